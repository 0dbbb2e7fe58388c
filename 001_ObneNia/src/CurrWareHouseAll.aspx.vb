Imports CalvoBex
Imports CalvoBex.SysConst
Partial Public Class CurrWareHouseAll
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' strHTML collects the area tags of the map, and img holds the image tag that points at them
    ''' through usemap '#Map'. Both are filled by Page_Load.
    ''' </summary>
    Public strFatherNo As String
    Public strHTML As String = ""
    Public strPicBack As String = ""
    Public strCityNo As String
    Public img As String = ""
    Public lType As Integer

#Region "  Web 窗体设计器生成 "

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        InitializeComponent()
        ' Login checking is turned off for this page during Init, before Page_Load runs.
        Me.m_bCheckLogin = False '不检查登陆
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strFatherNo = Me.G_objService.SB_MyTrim(Me.Request("FatherNo"))
        strCityNo = Me.G_objService.SB_MyTrim(Me.Request("City"))
        lType = CInt(Me.G_objService.SB_MyVal(Me.Request("Type")))
        Dim rs As ADODB.Recordset
        ' With no FatherNo in the request, the user's WareHouseNo parameter picks the record.
        ' Single quotes are doubled so the value stays inside the SQL string literal.
        If strFatherNo.Length > 0 Then
            rs = Me.G_objService.DB_ExecSelectSQL("Select * from MTObject where ObjectNo='" & Replace(strFatherNo, "'", "''") & "'", False)
        Else
            rs = Me.G_objService.DB_ExecSelectSQL("Select * from MTObject where ObjectNo='" & Replace(Me.G_objService.LG_GetParaStr(SysParaConstants.WareHouseNo), "'", "''") & "'", False)
        End If
        ' When the object is found, its WebSite field becomes the background image URL and its
        ' City replaces the City from the request. Otherwise strPicBack stays empty.
        If rs.EOF = False Then
            strPicBack = Me.G_objService.SB_MyTrim(rs.Fields("WebSite").Value)
            strCityNo = Me.G_objService.SB_MyTrim(rs.Fields("City").Value)
        End If


        Dim str As String = ""
        If strFatherNo.Length > 0 Then
            str = "Select * from MTWareHouse where  FatherNo='" & Replace(strFatherNo, "'", "''") & "'"
        Else
            str = "Select * from MTWareHouse where  FatherNo='" & Replace(Me.G_objService.LG_GetParaStr(SysParaConstants.WareHouseNo), "'", "''") & "'"
        End If
        ' The area tags in strHTML only act as links when the page puts them inside a map element
        ' named Map, which this image names through usemap.
        img = "<img src='" & System.Web.HttpUtility.HtmlAttributeEncode(strPicBack) & "'  border='0' usemap='#Map' />"
        Dim rs1 As ADODB.Recordset

        rs1 = Me.G_objService.DB_ExecSelectSQL(str, False)
        ' Each child warehouse row becomes one clickable area: ClassNo supplies the polygon
        ' coordinates and WareHouseNo the FatherNo of the link. Type 10 links to the move page, 20
        ' to inbound, 30 to outbound, and any other value to VisualLocation.aspx.
        If lType = 10 Then
            While rs1.EOF = False
                strHTML = strHTML & BuildArea(Me.G_objService.SB_MyTrim(rs1.Fields("ClassNo").Value), "WMSOpMoveLC.aspx", Me.G_objService.SB_MyTrim(rs1.Fields("WareHouseNo").Value))
                rs1.MoveNext()

            End While
        ElseIf lType = 20 Then
            While rs1.EOF = False
                strHTML = strHTML & BuildArea(Me.G_objService.SB_MyTrim(rs1.Fields("ClassNo").Value), "WMSOpInMain.aspx", Me.G_objService.SB_MyTrim(rs1.Fields("WareHouseNo").Value))
                rs1.MoveNext()

            End While
        Else
            If lType = 30 Then
                While rs1.EOF = False
                    strHTML = strHTML & BuildArea(Me.G_objService.SB_MyTrim(rs1.Fields("ClassNo").Value), "WMSOpOutMain.aspx", Me.G_objService.SB_MyTrim(rs1.Fields("WareHouseNo").Value))
                    rs1.MoveNext()

                End While
            Else
                While rs1.EOF = False
                    strHTML = strHTML & BuildArea(Me.G_objService.SB_MyTrim(rs1.Fields("ClassNo").Value), "VisualLocation.aspx", Me.G_objService.SB_MyTrim(rs1.Fields("WareHouseNo").Value))
                    rs1.MoveNext()

                End While
            End If
        End If

    End Sub

    ''' <summary>
    ''' For example, coords "10,20,30,40,50,60", page "WMSOpInMain.aspx" and wareHouseNo "A 1" give
    ''' href "WMSOpInMain.aspx?FatherNo=A+1". The result is the tag " &lt;area shape='poly'
    ''' coords='10,20,30,40,50,60' href='WMSOpInMain.aspx?FatherNo=A+1'/&gt;".
    ''' </summary>
    Private Function BuildArea(ByVal coords As String, ByVal page As String, ByVal wareHouseNo As String) As String
        Dim href As String = page & "?FatherNo=" & System.Web.HttpUtility.UrlEncode(wareHouseNo)
        Return " <area shape='poly' coords='" & System.Web.HttpUtility.HtmlAttributeEncode(coords) & "' href='" & System.Web.HttpUtility.HtmlAttributeEncode(href) & "'/>"
    End Function

    ''' <summary>
    ''' Appends path to the VisualLocation link exactly as given, with no encoding. For example,
    ''' "B2" gives "VisualLocation.aspx?FatherNo=B2".
    ''' </summary>
    Public Function GetPosition(ByVal path As String) As String
        Dim data As String = "VisualLocation.aspx?FatherNo=" & path
        Return data
    End Function

End Class
