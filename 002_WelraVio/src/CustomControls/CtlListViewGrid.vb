' Renders a server-side list view as a jqGrid table. The bound DataTable is written into a hidden
' XML island, and generated JavaScript builds the grid from that island, taking column names,
' widths and alignments from a comma-separated caption string. Callers set properties and call
' SetData, InitFormList, AddBtn and AddGroupHeader before rendering. Render then moves an optional
' total row into the grid footer, writes the island, the toolbar rows and the script, and the
' m_lNewUpdate bit mask chooses the standard buttons. Column ids of the form GCOLn tie together
' header parsing, XML cell order, footer totals and group headers, and optional nested grids load
' their rows from a URL when a row is expanded.
Option Strict Off
Imports System.IO
Imports System.Data.SqlClient
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports System.Xml
Namespace CustomControls
Public Class CtlListViewGrid
    Inherits WebControl
    Implements INamingContainer

    ''' <summary>
    ''' Service object taken from the page in OnInit; almost every helper below uses it for
    ''' captions, string helpers and queries, so no rendering helper may run before OnInit.
    ''' </summary>
    Private G_oSvc As SysServer = Nothing

    Private m_bMultiSel As Boolean = False
    ''' <summary>
    ''' Markup of every button added through AddBtn, joined in call order and written into the
    ''' footer row.
    ''' </summary>
    Private m_strAddBtn As String = ""
    Private m_lPrtTempletIdx As Integer = 0
    Private m_strHeaderCaption As String = ""
    ''' <summary>
    ''' Bit mask of toolbar options. 896 is 512 + 256 + 128, which turns on the Excel, refresh and
    ''' direct-print buttons and leaves off the print (mask 6) and search (&amp;H20) options.
    ''' </summary>
    Private m_lNewUpdate As Integer = 896
    ''' <summary>
    ''' Holds the caller's table itself, not a copy, so removing the total row in GetTotalRowString
    ''' also changes the caller's table.
    ''' </summary>
    Private m_oDataTable As DataTable = Nothing
    Private m_bLastTotal As Boolean = False
    ''' <summary>
    ''' When False, Render writes no data island and no total row, and the grid script gets no
    ''' datastr, so the grid is created empty.
    ''' </summary>
    Private m_bRunning As Boolean = True
    ''' <summary>
    ''' Row count given to the client Excel export; SetData sets it and GetTotalRowString lowers it
    ''' by one.
    ''' </summary>
    Private m_lRows As Integer = 0
    Private m_bCvtFormat As Boolean = False
    ''' <summary>
    ''' Form list index from InitFormList; MakeToXML converts values through that form only when
    ''' this is above zero and m_bCvtFormat is set.
    ''' </summary>
    Private m_lFormIdx As Integer = -1
    ''' <summary>
    ''' Element id of the main grid table; the pager, resize, footer and cell-reading scripts all
    ''' look the grid up by this id.
    ''' </summary>
    Private m_strGridObjeName As String = "listviewgrid"
    Private m_bSubGrid As Boolean = False
    Private m_lSubGridType As Integer = 0
    Private m_lSubFormIdx As Integer = -1
    ''' <summary>
    ''' Page queried by an expanded first-level sub-grid; GridType, FormListIndex and the encoded
    ''' AttSQL are added to it as query parameters.
    ''' </summary>
    Private m_strSubDataURL As String = "../SysBase/SysData/GetDataFormList.aspx"
    ''' <summary>
    ''' JavaScript inserted into the first-level expand handler; it can read the expanded row as
    ''' oRow and must set strAttSQL, which is then base64 encoded into the request URL.
    ''' </summary>
    Private m_strSubDataSQLScript As String = ""

    Private m_bSubSubGrid As Boolean = False
    Private m_lSubSubGridType As Integer = 0
    Private m_lSubSubFormIdx As Integer = -1
    Private m_strSubSubDataURL As String = "../SysBase/SysData/GetDataFormList.aspx"
    Private m_strSubSubDataSQLScript As String = ""
    ''' <summary>
    ''' jqGrid groupHeaders entries built by AddGroupHeader, separated by commas and placed inside
    ''' an array literal in the grid script.
    ''' </summary>
    Private m_strGroupHeader As String = ""
    Private Const conBtnEasyUIClass = "easyui-linkbutton"
    Private Const conBtnMnuEasyUIClass = "easyui-splitbutton"
    ''' <summary>
    ''' Gets the service object from the page at init time, so the rendering helpers can use it
    ''' later in the page cycle.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)
        G_GetPageSvc(Page, G_oSvc)
    End Sub
    '下面是设置是否多选
    Public Property IsMultiSel() As Boolean
        Get
            Return m_bMultiSel
        End Get
        Set(ByVal value As Boolean)
            m_bMultiSel = value
        End Set
    End Property
    ''' <summary>
    ''' Comma-separated column header list in the form name[width/align]; InitFormList overwrites
    ''' it, and both PricessHeaderString and the Excel column count read it.
    ''' </summary>
    Public Property CaptionString() As String
        Get
            Return m_strHeaderCaption
        End Get
        Set(ByVal value As String)
            m_strHeaderCaption = value
        End Set
    End Property
    Public Property PrtTempletIdx() As Integer
        Get
            Return m_lPrtTempletIdx
        End Get
        Set(ByVal value As Integer)
            m_lPrtTempletIdx = value
        End Set
    End Property
    ''' <summary>
    ''' Set to False to render only the grid layout, with no data, island or totals.
    ''' </summary>
    Public Property Running() As Boolean
        Get
            Return m_bRunning
        End Get
        Set(ByVal value As Boolean)
            m_bRunning = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the toolbar bit mask described at m_lNewUpdate; the caller sets the whole mask at
    ''' once.
    ''' </summary>
    Public Property DoNewUpdate() As Integer
        Get
            Return m_lNewUpdate
        End Get
        Set(ByVal value As Integer)
            m_lNewUpdate = value
        End Set
    End Property
    ''' <summary>
    ''' SetData and GetTotalRowString overwrite this value, so setting it by hand only matters when
    ''' it is set after them.
    ''' </summary>
    Public Property Rows() As Integer
        Get
            Return m_lRows
        End Get
        Set(ByVal value As Integer)
            m_lRows = value
        End Set
    End Property
    '是否格式转换
    Public Property IsCvtFormat() As Boolean
        Get
            Return m_bCvtFormat
        End Get
        Set(ByVal value As Boolean)
            m_bCvtFormat = value
        End Set
    End Property
    '下面是设置是否有子列表
    Public Property IsSubGrid() As Boolean
        Get
            Return m_bSubGrid
        End Get
        Set(ByVal value As Boolean)
            m_bSubGrid = value
        End Set
    End Property
    ''' <summary>
    ''' 0 takes sub-grid columns from a form list; any other value takes them from a month-group
    ''' detail table, using SubFormIdx as the group index.
    ''' </summary>
    Public Property SubGridType() As Integer
        Get
            Return m_lSubGridType
        End Get
        Set(ByVal value As Integer)
            m_lSubGridType = value
        End Set
    End Property
    ''' <summary>
    ''' The sub-grid expand handler is generated only when this is above zero; otherwise only the
    ''' plus icons appear.
    ''' </summary>
    Public Property SubFormIdx() As Integer
        Get
            Return m_lSubFormIdx
        End Get
        Set(ByVal value As Integer)
            m_lSubFormIdx = value
        End Set
    End Property
    Public Property SubDataURL() As String
        Get
            Return m_strSubDataURL
        End Get
        Set(ByVal value As String)
            m_strSubDataURL = value
        End Set
    End Property
    ''' <summary>
    ''' Must be valid JavaScript, because it is pasted as is into the expand function body.
    ''' </summary>
    Public Property SubDataSQLScript() As String
        Get
            Return m_strSubDataSQLScript
        End Get
        Set(ByVal value As String)
            m_strSubDataSQLScript = value
        End Set
    End Property


    Public Property IsSubSubGrid() As Boolean
        Get
            Return m_bSubSubGrid
        End Get
        Set(ByVal value As Boolean)
            m_bSubSubGrid = value
        End Set
    End Property
    Public Property SubSubGridType() As Integer
        Get
            Return m_lSubSubGridType
        End Get
        Set(ByVal value As Integer)
            m_lSubSubGridType = value
        End Set
    End Property
    Public Property SubSubFormIdx() As Integer
        Get
            Return m_lSubSubFormIdx
        End Get
        Set(ByVal value As Integer)
            m_lSubSubFormIdx = value
        End Set
    End Property
    Public Property SubSubDataURL() As String
        Get
            Return m_strSubSubDataURL
        End Get
        Set(ByVal value As String)
            m_strSubSubDataURL = value
        End Set
    End Property
    ''' <summary>
    ''' Third-level counterpart of SubDataSQLScript, run in the second-level expand handler with
    ''' that row as oRow.
    ''' </summary>
    Public Property SubSubDataSQLScript() As String
        Get
            Return m_strSubSubDataSQLScript
        End Get
        Set(ByVal value As String)
            m_strSubSubDataSQLScript = value
        End Set
    End Property
    ''' <summary>
    ''' Returns False and adds nothing when the service's error value is 5; otherwise appends one
    ''' link button built with no icon and the given optional pixel width. strBtnCap may hold
    ''' "caption,tooltip".
    ''' </summary>
    Public Function AddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String, ByVal bNoDataEnable As Boolean, Optional ByVal lWidth As Integer = 0) As Boolean
        If GetAWErrorValue(G_oSvc) = 5 Then
            AddBtn = False
            Return AddBtn
        End If
        If lWidth = 0 Then lWidth = 0
        ' The appended markup is written in the footer, and a non-empty list also makes
        ' OnGridResize keep 160 rather than 130 pixels free for the footer.
        m_strAddBtn &= GetOneAddBtn(0, strBtnName, strBtnCap, "", "", strClickFun, bNoDataEnable, False, lWidth)
        AddBtn = True
    End Function
    ''' <summary>
    ''' Call before rendering. bWithTotalRow means the last row of oData holds totals; Render will
    ''' remove it from oData and show it in the grid footer.
    ''' </summary>
    Public Sub SetData(ByRef oData As DataTable, ByVal bWithTotalRow As Boolean)
        m_oDataTable = oData
        m_bLastTotal = bWithTotalRow
        m_lRows = oData.Rows.Count
    End Sub

    ''' <summary>
    ''' Loads the form list, keeps its index for value conversion and replaces the header caption
    ''' with the form's parameter string 3. Returns False and changes nothing when the index is not
    ''' positive or the load fails.
    ''' </summary>
    Public Function InitFormList(ByVal lFormIndex As Integer) As Boolean
        Dim oFormList As SysFormList = New SysFormList()
        oFormList.SetService(G_oSvc)
        InitFormList = False
        ' VB's And does not short-circuit, so LoadQueryList is called even when lFormIndex is not
        ' positive; the result is still False.
        If lFormIndex > 0 And oFormList.LoadQueryList(lFormIndex, False) Then
            m_lFormIdx = lFormIndex
            m_strHeaderCaption = oFormList.GetParaString(3, "")
            InitFormList = True
        End If
    End Function
    ''' <summary>
    ''' Spans lCount columns starting at the 1-based column lFromCol under one heading. For example,
    ''' AddGroupHeader(2, 3, "Qty") adds {startColumnName: 'GCOL2',numberOfColumns:3,...} over the
    ''' second, third and fourth columns.
    ''' </summary>
    Public Sub AddGroupHeader(ByVal lFromCol As Integer, ByVal lCount As Integer, ByVal strCaption As String)
        ' Puts a comma between entries so the accumulated string can be placed directly inside the
        ' groupHeaders array.
        If m_strGroupHeader.Length > 0 Then m_strGroupHeader &= ","
        m_strGroupHeader &= "{startColumnName: 'GCOL" & lFromCol & "',numberOfColumns:" & lCount & ",titleText:'<div style=""text-align:center;"">" & strCaption & "</div>'}"
    End Sub

    ''' <summary>
    ''' Writes the whole control as one outer table: helper script, data island row, optional search
    ''' header row, grid and pager with its setup script, then a footer row that depends on the
    ''' search flag.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        Dim strTotalData As String = ""  '记录总计行字符串组合
        Dim strFootScript As String = ""
        ' The total row must be taken out before MakeToXML serializes the table; otherwise it
        ' would appear as an ordinary data row as well as in the footer.
        If m_bRunning Then strTotalData = GetTotalRowString(m_bLastTotal, m_oDataTable) ' 删除最后的总计行，单独列
        ' Defines GetCellValue and ExpExcel ahead of the grid so toolbar onclick handlers can call
        ' them.
        writer.Write(GetGridHTMLScriptFun())
        writer.Write("<table width='100%' class='MyCtlLv' height='100%' cellSpacing='0' cellPadding='0' border='0'>") '开始主表格 
        If m_bRunning Then
            writer.Write("<TR><TD>")
            ' The island must sit in the page before the grid script, because that script reads it
            ' by id when it runs.
            writer.Write(MakeToXML(m_oDataTable, False, -1, -1))
            writer.Write("</TD></TR>")
        End If
        ' &H20 (32) is the search flag; only with it set does a header row with the search and
        ' standard buttons appear.
        If (m_lNewUpdate And &H20) <> 0 Then  '如果需要搜索按钮
            writer.Write("<TR><TD>")
            writer.Write(GetGridHTMLHead())
            writer.Write("</TD></TR>")
        End If

        writer.Write("<TR><TD valign='top'>" & vbCrLf)
        ' The empty table and the pager1 div are the elements the following jqGrid script fills.
        writer.Write("<table id='" & m_strGridObjeName & "'></table>")
        writer.Write("<div id='pager1'></div>")
        writer.Write(GetGridHTMLScriptExe(strTotalData))

        writer.Write("</TD></TR>" & vbCrLf)

        ' With search on, the footer shows only the added buttons, because the standard buttons
        ' are already in the header row.
        If (m_lNewUpdate And &H20) <> 0 Then
            strFootScript = GetGridHTMLBottomPage()
            If strFootScript.Length > 0 Then
                writer.Write("<TR><TD>")
                writer.Write(strFootScript)
                writer.Write("</TD></TR>")
                writer.Write("<TR height=5><TD></TD></TR>")
            End If
        Else
            ' Without search, the footer carries both the added and the standard buttons; when no
            ' button was added, this returns an empty string and no standard buttons are shown at
            ' all.
            strFootScript = GetGridHTMLBottomBtn()
            If strFootScript.Length > 0 Then
                writer.Write("<TR><TD>")
                writer.Write(strFootScript)
                writer.Write("</TD></TR>")
                writer.Write("<TR><TD></TD></TR>")

            End If
        End If

        writer.Write("</TABLE>") '结束主表格
    End Sub
    ''' <summary>
    ''' Builds the search header row: a spacer, the search button on the left, then the
    ''' right-aligned standard buttons. A mask equal to 4 gives an empty string.
    ''' </summary>
    Private Function GetGridHTMLHead() As String
        Dim strData As String = ""
        If Me.m_lNewUpdate <> 4 Then
            strData &= "<div>"
            strData &= "<table width ='100%' border=0 class='MyCtlLv'>"
            strData &= vbTab & " <TR>"
            If (m_lNewUpdate And &H20) <> 0 Then  '如果需要搜索按钮
                strData &= "<TD width =10></TD>"
            End If
            strData &= vbTab & vbTab & "<TD align ='left'>"
            strData &= GetSearchBtn()
            strData &= vbTab & vbTab & "</TD>"
            strData &= GetStandarBtn(False)
            strData &= vbTab & vbTab & "<TD width ='20'></TD>"
            strData &= vbTab & "</TR>"
            strData &= "</table>"
            strData &= "</div>"
        End If
        Return strData
    End Function
    ''' <summary>
    ''' Footer row used when search is on; it is built even when no button was added, so Render
    ''' writes it whenever the search flag is set.
    ''' </summary>
    Private Function GetGridHTMLBottomPage() As String
        Dim strData As String = ""
        strData &= "<div>"
        strData &= "<table width ='100%'>"
        strData &= vbTab & " <TR>"
        strData &= vbTab & vbTab & "<TD width =20>"
        strData &= vbTab & vbTab & "</TD>"
        strData &= vbTab & vbTab & "<TD align ='left'>"
        strData &= Me.m_strAddBtn
        strData &= vbTab & vbTab & "</TD>"
        strData &= vbTab & vbTab & "<TD align='right'>"
        strData &= vbTab & vbTab & "</TD>"
        strData &= vbTab & "</TR>"
        strData &= "</table>"
        strData &= "</div>"
        Return strData
    End Function
    ''' <summary>
    ''' Footer row used when search is off; returns an empty string unless at least one button was
    ''' added, which is how Render decides to skip the row.
    ''' </summary>
    Private Function GetGridHTMLBottomBtn() As String
        Dim strData As String = ""
        If Len(m_strAddBtn) > 0 Then
            strData &= "<div>"
            strData &= "<table width ='100%' height='30px'>"
            strData &= vbTab & " <TR>"
            strData &= vbTab & vbTab & "<TD width =10></TD>"
            strData &= vbTab & vbTab & "<TD align ='left'>"
            strData &= Me.m_strAddBtn
            strData &= vbTab & vbTab & "</TD>"
            strData &= GetStandarBtn(False)
            strData &= vbTab & vbTab & "<TD width ='20'></TD>"
            strData &= vbTab & "</TR>"
            strData &= "</table>"
            strData &= "</div>"
        End If
        Return strData
    End Function
    ''' <summary>
    ''' Returns one table cell holding the refresh, print, direct-print and Excel buttons that the
    ''' m_lNewUpdate bits enable; captions and tooltips come from DB_GetFieldCaption.
    ''' </summary>
    Private Function GetStandarBtn(ByVal bAlignLeft As Boolean) As String ' 获取标准按钮
        Dim ostrTmp As New StringBuilder("")
        Dim strPosi As String = ""
        Dim strIconClass As String = ""

        If bAlignLeft Then
            strPosi = "left"
        Else
            strPosi = "right"
        End If
        ostrTmp.Append("<TD align =" & strPosi & ">" & vbCrLf)
        ' &H100 (256) adds a refresh button that calls the page's RefreshData function.
        If (m_lNewUpdate And &H100) <> 0 Then  '刷新
            ostrTmp.Append(vbTab & vbTab & vbTab & "<INPUT class='LVBtnNormal' ACCESSKEY=""R"" id='BtnRefresh'  onclick='RefreshData()' type='button' value='" & G_oSvc.DB_GetFieldCaption(7004038) & "' title='" & G_oSvc.DB_GetFieldCaption(7004039) & "' name='BtnRefresh'>" & vbCrLf)
        End If
        ' Mask 6 tests two bits, so either bit 2 or bit 4 is enough to add the print button.
        If (m_lNewUpdate And 6) <> 0 Then  '打印
            ostrTmp.Append("<INPUT class='LVBtnNormal' ACCESSKEY=""P"" id='BtnPrint'  onclick='DoOpPrint()' type='button' value='" & G_oSvc.DB_GetFieldCaption(7004006) & "' title='" & G_oSvc.DB_GetFieldCaption(7004007) & "' name='BtnPrint'>" & vbCrLf)
        End If
        ' Bit 128 passes the print template index and the grid id to the page's DoOpPrtDir
        ' function.
        If (m_lNewUpdate And 128) <> 0 Then  '直接打印
            ostrTmp.Append("<INPUT class='LVBtnNormal'  id='BtnPrtDirect'  onclick='DoOpPrtDir(" & m_lPrtTempletIdx & "," & m_strGridObjeName & ")' type='button' value='" & G_oSvc.DB_GetFieldCaption(7004042) & "' title='" & G_oSvc.DB_GetFieldCaption(7004043) & "' name='BtnPrtDirect'>" & vbCrLf)
        End If
        ' The icon class can come from a system value; an empty value falls back to the built-in
        ' Font Awesome class.
        strIconClass = G_oSvc.DB_GetSystemValue(10158)
        If strIconClass.Length = 0 Then strIconClass = "fa fa-file-excel-o iconBtn"
        ' Bit 512 adds an EasyUI link button that calls ExpExcel, defined in GetGridHTMLScriptFun;
        ' caption and tooltip are joined with a comma so GetOneAddBtn can split them again.
        If (m_lNewUpdate And 512) <> 0 Then  '导出Excel
            ostrTmp.Append(GetOneAddBtn(0, "BtnExcel", G_oSvc.DB_GetFieldCaption(7004050) & "," & G_oSvc.DB_GetFieldCaption(7004051), strIconClass, "", "ExpExcel()", False, False, 0))
        End If
        ostrTmp.Append("</TD>" & vbCrLf)
        Return ostrTmp.ToString
    End Function

    ''' <summary>
    ''' Builds the script that creates the main grid. strTotalData is the footer object body from
    ''' GetTotalRowString and is placed into gridComplete, so totals are set again after each grid
    ''' load.
    ''' </summary>
    Private Function GetGridHTMLScriptExe(ByVal strTotalData As String) As String ' Javascript 的内容 
        Dim strScript As String = ""
        strScript &= "<script type=""text/javascript"">" & vbCrLf
        ' then create the function to resize the grid:
        strScript &= "function OnGridResize()"
        ' OnGridResize is only defined here; it relies on Ext and a pQry panel object that must
        ' exist elsewhere on the page.
        strScript &= "{jQuery('#" & m_strGridObjeName & "').setGridWidth(document.body.clientWidth-10,false);"
        ' The footer row with added buttons takes extra height, so 160 rather than 130 pixels are
        ' subtracted when buttons exist.
        If m_strAddBtn.Length = 0 Then
            strScript &= "jQuery('#" & m_strGridObjeName & "').setGridHeight(Ext.getBody().getHeight()-pQry.getInnerHeight()-pQry.getFrameHeight()-130);"
        Else
            strScript &= "jQuery('#" & m_strGridObjeName & "').setGridHeight(Ext.getBody().getHeight()-pQry.getInnerHeight()-pQry.getFrameHeight()-160);"
        End If
        strScript &= "}"

        strScript &= "jQuery('#" & m_strGridObjeName & "').jqGrid({" & vbCrLf
        strScript &= "datatype:'xmlstring'," & vbCrLf
        ' datastr is read from the island's innerHTML, so the grid loads once from local XML and
        ' pages on the client (loadonce).
        If m_bRunning Then
            strScript &= "datastr:document.getElementById('xmlDataListViewMy').innerHTML," & vbCrLf
        End If
        ' 头部信息   
        strScript &= PricessHeaderString(m_strHeaderCaption) & vbCrLf

        strScript &= "gridview: true," & vbCrLf
        strScript &= "height:300," & vbCrLf
        strScript &= "autowidth:true," & vbCrLf
        strScript &= "shrinkToFit:false," & vbCrLf
        strScript &= "autoscroll:true," & vbCrLf
        strScript &= "rownumbers:true," & vbCrLf
        strScript &= "rowNum:50," & vbCrLf
        strScript &= "viewrecords: true," & vbCrLf
        strScript &= "loadonce: true," & vbCrLf
        strScript &= "footerrow:true," & vbCrLf
        If m_bMultiSel Then
            strScript &= "multiselect:true," & vbCrLf
        End If
        ' Sub-grid setup. When SubFormIdx is not positive, only subGrid:true and the
        ' subGridOptions are written, with no expand handler.
        If m_bSubGrid Then
            strScript &= "subGrid:true," & vbCrLf
            ' The expand handler builds a child table and pager inside the expanded row and loads
            ' it by XML from SubDataURL.
            If m_lSubFormIdx > 0 Then
                strScript &= "subGridRowExpanded: function(subgrid_id, row_id) {" & vbCrLf
                strScript &= "var oRow =$('#" & m_strGridObjeName & "').jqGrid('getRowData', row_id);" & vbCrLf
                strScript &= "var strAttSQL = '';" & vbCrLf
                ' The caller's script runs with oRow holding the expanded row's GCOLn values, so
                ' it can build strAttSQL from them.
                strScript &= m_strSubDataSQLScript & vbCrLf
                ' Base64 keeps quotes and spaces of the script's text out of the raw query string.
                strScript &= "var strAttSQL = base64encode(strAttSQL);" & vbCrLf
                'create a unique id for the sub-grid's table
                strScript &= "var subgrid_table_id;" & vbCrLf
                ' The _t and _f suffixes give each expanded row its own table and pager ids, so
                ' several open sub-grids do not clash.
                strScript &= "subgrid_table_id = subgrid_id+'_t';" & vbCrLf
                strScript &= "subgrid_footer_id= subgrid_id+'_f';" & vbCrLf
                strScript &= "$(""#""+subgrid_id).html(""<table id='""+subgrid_table_id+""' class='scroll'></table><div id='""+subgrid_footer_id+""'></div>"");" & vbCrLf
                strScript &= "jQuery('#'+subgrid_table_id).jqGrid({" & vbCrLf
                strScript &= "datatype:'xml'," & vbCrLf
                ' GridType and FormListIndex tell the data page which column layout to use; they
                ' must match the header from GetSubGridHeader so columns line up.
                strScript &= "url:'" & m_strSubDataURL & "?XMLHeader=1&GridType=" & m_lSubGridType & "&FormListIndex=" & m_lSubFormIdx & "&AttSQL='+strAttSQL," & vbCrLf
                strScript &= PricessHeaderString(GetSubGridHeader(m_lSubGridType, m_lSubFormIdx)) & vbCrLf
                strScript &= "scroll:0," & vbCrLf
                strScript &= "gridview: true," & vbCrLf
                strScript &= "height:'100%'," & vbCrLf
                strScript &= "rownumbers:true," & vbCrLf
                strScript &= "rowNum:10000,"
                strScript &= "pager: subgrid_footer_id,"
                ' The third level repeats the second-level pattern inside the sub-grid options and
                ' is generated only when SubFormIdx is also above zero.
                If m_bSubSubGrid Then  ' Three Level Grid ,Default Not Allow !
                    strScript &= "subGrid:true," & vbCrLf
                    If m_lSubSubFormIdx > 0 Then
                        strScript &= "subGridRowExpanded: function(subsubgrid_id, row_id) {" & vbCrLf
                        strScript &= "var oRow =$('#'+subgrid_table_id).jqGrid('getRowData', row_id);" & vbCrLf
                        strScript &= "var strAttSQL = '';" & vbCrLf
                        strScript &= m_strSubSubDataSQLScript & vbCrLf
                        strScript &= "var strAttSQL = base64encode(strAttSQL);" & vbCrLf
                        strScript &= "var subsubgrid_table_id;" & vbCrLf
                        strScript &= "subsubgrid_table_id = subsubgrid_id+'_t';" & vbCrLf
                        strScript &= "subsubgrid_footer_id= subsubgrid_id+'_f';" & vbCrLf
                        strScript &= "$(""#""+subsubgrid_id).html(""<table id='""+subsubgrid_table_id+""' class='scroll'></table><div id='""+subsubgrid_footer_id+""'></div>"");" & vbCrLf
                        strScript &= "jQuery('#'+subsubgrid_table_id).jqGrid({" & vbCrLf
                        strScript &= "datatype:'xml'," & vbCrLf
                        strScript &= "url:'" & m_strSubSubDataURL & "?XMLHeader=1&GridType=" & m_lSubSubGridType & "&FormListIndex=" & m_lSubSubFormIdx & "&AttSQL='+strAttSQL," & vbCrLf
                        strScript &= PricessHeaderString(GetSubGridHeader(m_lSubSubGridType, m_lSubSubFormIdx)) & vbCrLf
                        strScript &= "scroll:0," & vbCrLf
                        strScript &= "gridview: true," & vbCrLf
                        strScript &= "height:'100%'," & vbCrLf
                        strScript &= "rownumbers:true," & vbCrLf
                        strScript &= "rowNum:10000,"
                        strScript &= "pager: subsubgrid_footer_id,"
                        strScript &= "});"

                        strScript &= "jQuery('#'+subsubgrid_table_id).jqGrid('navGrid','#'+subsubgrid_footer_id,{edit:false,add:false,del:false,search:false,refresh:false});"
                        strScript &= "jQuery('#'+subsubgrid_table_id).navButtonAdd('#'+subsubgrid_footer_id,{caption:'Excel&nbsp;&nbsp;',buttonicon:'ui-icon-excel',onClickButton: function(){alert('导出excel');},position:'last'});"
                        'Three
                        strScript &= "}," & vbCrLf
                        strScript &= "subGridOptions:{" & vbCrLf
                        strScript &= "openicon:'ui-icon-arrowreturn-1-e'," & vbCrLf
                        strScript &= "reloadOnExpand:false,selectOnExpand:true}," & vbCrLf
                    End If
                End If
            strScript &= "});"
            strScript &= "jQuery('#'+subgrid_table_id).jqGrid('navGrid','#'+subgrid_footer_id,{edit:false,add:false,del:false,search:false,refresh:false});"
            strScript &= "jQuery('#'+subgrid_table_id).navButtonAdd('#'+subgrid_footer_id,{caption:'Excel&nbsp;&nbsp;',buttonicon:'ui-icon-excel',onClickButton: function(){alert('导出excel');},position:'last'});"

            ' Two
            strScript &= "}," & vbCrLf
            End If
            ' reloadOnExpand:false keeps an expanded sub-grid's rows after the first fetch instead
            ' of requesting them on every expand.
            strScript &= "subGridOptions:{" & vbCrLf
            strScript &= "openicon:'ui-icon-arrowreturn-1-e'," & vbCrLf
            strScript &= "reloadOnExpand:false,selectOnExpand:true}," & vbCrLf
        End If
        strScript &= "caption:''," & vbCrLf
        strScript &= "pager : jQuery('#pager1')," & vbCrLf
        ' footerData('set') fills the footer row created by footerrow:true; keys follow GCOLn, so
        ' total column j goes under header column j.
        strScript &= "gridComplete: function() {jQuery('#" & m_strGridObjeName & "').footerData('set',{" & strTotalData & "});} " & vbCrLf


        ' The navigator is attached with every built-in action turned off, so the pager only shows
        ' paging controls.
        strScript &= "}).navGrid('#pager1', {refresh:false,search:false,edit:false,add:false,del:false});" & vbCrLf
        '分组
        If m_strGroupHeader.Length > 0 Then
            ' Group headers must be set after the grid exists, so this call follows the grid
            ' constructor.
            strScript &= "jQuery('#" & m_strGridObjeName & "').jqGrid('setGroupHeaders',{useColSpanStyle:true,groupHeaders:[" & m_strGroupHeader & "]});" & vbCrLf
        End If
        strScript &= "</script>" & vbCrLf
        Return strScript
    End Function
    ''' <summary>
    ''' Builds page-level helpers: GetCellValue returns column lCol (1-based, as GCOLn) of the
    ''' selected row, and ExpExcel writes the island data to a new Excel workbook.
    ''' </summary>
    Private Function GetGridHTMLScriptFun() As String
        Dim ostrTmp As New StringBuilder("")
        ostrTmp.Append("<script>" & vbCrLf)
        ' Reads only the single selrow; with multiselect on, this is the last row selected.
        ostrTmp.Append("function GetCellValue(lCol){var rowDatas = $('#" & m_strGridObjeName & "').jqGrid('getRowData', $('#" & m_strGridObjeName & "').jqGrid('getGridParam','selrow'));return rowDatas['GCOL'+lCol];}")
        ostrTmp.Append("function ExpExcel()")
        ' Parses the island text with MSXML through ActiveXObject, so the export only works where
        ' the browser allows ActiveX objects.
        ostrTmp.Append("{var oXMLDoc=new ActiveXObject('MSXML2.DOMDocument');oXMLDoc.async = false;oXMLDoc.loadXML(document.getElementById('xmlDataListViewMy').innerHTML);var oNodeBase = oXMLDoc.documentElement;")
        ostrTmp.Append("try{var oXL=new ActiveXObject('Excel.Application');")
        ostrTmp.Append("oXL.Visible = true;var oWB=oXL.Workbooks.Add();var oSheet = oWB.ActiveSheet;var i,j;var lColIdx=0;")
        ' The column count is one more than the number of comma-separated header items, and the
        ' row count is m_lRows, which already excludes the removed total row.
        ostrTmp.Append("var lCols=" & G_oSvc.SB_SeperateGetCount(m_strHeaderCaption, ",") + 1 & ";var lRows=" & m_lRows.ToString & ";lColIdx=0;")
        ' Only visible columns are exported; each gets its heading, a width equal to the jqGrid
        ' pixel width divided by 7, and text format '@' so values are not reinterpreted.
        ostrTmp.Append("for(j=0;j<lCols;j++){if ($('#listviewgrid').getColProp('GCOL'+j).hidden==false){oSheet.Cells(1,lColIdx+1).value=$('#listviewgrid').jqGrid('getGridParam','colNames')[j];")
        ostrTmp.Append("oSheet.Columns(lColIdx+1).ColumnWidth=$('#listviewgrid').getColProp('GCOL'+j).width/7;oSheet.Columns(lColIdx+1).NumberFormatLocal= '@';")
        ostrTmp.Append("lColIdx=lColIdx+1;}}")
        ostrTmp.Append("var aWidth=new Array();for(j=1;j<=lCols;j++)if($('#listviewgrid').getColProp('GCOL'+j).hidden==false)aWidth[j]=1;else aWidth[j]=0;")
        ostrTmp.Append("for(i=0;i<lRows;i++){var lColIdx=0;for(j=0;j<lCols;j++){if(aWidth[j]>0){if(oNodeBase.childNodes(i).childNodes(j-1)!=null)oSheet.Cells(i+2,lColIdx+1).value=oNodeBase.childNodes(i).childNodes(j-1).text;lColIdx=lColIdx+1;}}}")
        ' Any failure in creating or filling the workbook ends in an alert that adds a caption
        ' text to a hint about browser settings.
        ostrTmp.Append("}catch(err){alert('Pls Check IE Setting!\n" & G_oSvc.DB_GetFieldCaption(6000335) & "')}}")
        ostrTmp.Append("</script>")
        Return ostrTmp.ToString
    End Function
    '下面GetOneAddBtn 是为了在Footer或Header中增加按钮操作
    Private Function GetOneAddBtn(ByVal lBtnType As Integer, ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strIconCss As String, ByVal strDataOption As String, ByVal strClickFun As String, ByVal bNoDataEnable As Boolean, ByVal bPrvLocked As Boolean, ByVal lWidth As Integer) As String
        ' Builds one EasyUI anchor button. For example, strBtnCap "Save,Store" and strClickFun
        ' "DoSave('a')" with width 100 give an anchor showing Save, titled Store, with
        ' style='width:100px' and onclick='DoSave("a")'.
        Dim strData As String = ""
        Dim strBtnCap1 As String = ""
        Dim strToolTip As String = ""
        Dim strStyle As String = ""
        Dim bLocked As Boolean
        ' The onclick attribute is written in single quotes, so single quotes in the handler
        ' become double quotes to keep the attribute intact.
        strClickFun = strClickFun.Replace("'", Chr(34))
        ' The first comma-separated part is the visible caption and the second part is the
        ' tooltip; a caption without a comma has no tooltip.
        strBtnCap1 = G_oSvc.SB_SeperateGetItem(strBtnCap, 1, ",")
        strToolTip = G_oSvc.SB_SeperateGetItem(strBtnCap, 2, ",")
        ' The tooltip becomes a Title attribute only when present, so buttons without one carry no
        ' empty title.
        If Len(strToolTip) > 0 Then strToolTip = " Title='" & strToolTip & "'"
        bLocked = bPrvLocked
        ' data-options is assembled as an EasyUI option list: iconCls first, then a disabled
        ' setting, then any extra options the caller gives.
        If strIconCss.Length > 0 Then strIconCss = "iconCls:'" & strIconCss & "'"
        ' A locked button is always disabled; otherwise disabled:false is written only when
        ' bNoDataEnable is False, and with True no disabled option is written.
        If bLocked Then
            If strIconCss.Length > 0 Then strIconCss &= ","
            strIconCss &= "disabled:true"
        Else

            If Not bNoDataEnable Then
                If strIconCss.Length > 0 Then strIconCss &= ","
                strIconCss &= "disabled:false"
            End If
        End If

        strIconCss &= strDataOption

        strStyle = ""
        ' A width of zero or less writes no style, so EasyUI sizes the button itself.
        If lWidth > 0 Then strStyle = "style='width:" & lWidth & "px'"
        Dim strClass = conBtnEasyUIClass
        ' Type 1 renders a split-button menu class; every other value gives a plain link button.
        If lBtnType = 1 Then strClass = conBtnMnuEasyUIClass
        strData &= "<a href='#' class='" & strClass & "'" & strToolTip & " data-options=""" & strIconCss & """ id='" & strBtnName & "' " & strStyle & " onclick='" & strClickFun & "' name='" & strBtnName & "'>" & strBtnCap1 & "</a>" & vbCrLf

        Return strData
    End Function
    ''' <summary>
    ''' Turns "name[width/align],..." into jqGrid colNames and colModel text, naming column i GCOLi
    ''' from 1. For example, "Name[1500/0],Amt[1200/1],Code" gives Name width 100 left, Amt width 80
    ''' right with float sorting, and Code with default settings.
    ''' </summary>
    Private Function PricessHeaderString(ByVal strHeader As String) As String
        Dim lWidth As Integer
        Dim lAlign As Integer
        Dim lColCount As Integer = 0
        Dim i As Integer
        Dim lPosi As Integer
        Dim strAll As String
        Dim strData As String = ""
        Dim strColModel As String = ""
        Dim strColNames As String = ""
        Dim strTmp As String
        Dim strWidth As String
        ' SB_SeperateGetCount gives the number of comma-separated items; the loop reads items 1 to
        ' that count.
        Dim lTotalCol As Integer = G_oSvc.SB_SeperateGetCount(strHeader, ",")
        For i = 1 To lTotalCol
            strAll = G_oSvc.SB_SeperateGetItem(strHeader, i, ",")
            ' An item with no bracket is treated as a plain name with default width and alignment.
            lPosi = InStr(strAll, "[") ' 按位置 如果0 那么没有设置 否则有设置
            If lPosi > 0 Then
                ' The text before the bracket becomes the column title, written in double quotes.
                strColNames &= Chr(34) & Microsoft.VisualBasic.Left(strAll, lPosi - 1) & Chr(34) & ","
                ' Keeps the text after "[" and then drops the last character, leaving
                ' "width/align"; this expects the item to end with "]".
                strWidth = Microsoft.VisualBasic.Right(strAll, Len(strAll) - lPosi)
                strWidth = Microsoft.VisualBasic.Left(strWidth, Len(strWidth) - 1) '这个才是包含[]里的字符串
                ' Widths are stored in twips and divided by 15 for pixels, rounded into an
                ' Integer; 1500 gives 100, while 45 gives 3, which counts as a hidden column.
                lWidth = Val(G_oSvc.SB_SeperateGetItem(strWidth, 1, "/")) / 15 '数据库中保存值是twips 所以要除以15
                lAlign = Val(G_oSvc.SB_SeperateGetItem(strWidth, 2, "/"))
                ' A pixel width of 3 or less hides the column, so a zero or tiny width keeps the
                ' column in the data but out of view.
                If lWidth > 3 Then
                    strTmp = "width:" + Convert.ToString(lWidth) + ","
                    lColCount = lColCount + 1
                Else
                    strTmp = "hidden:true,"
                End If

                strData = "{name:'GCOL" & i.ToString & "',index:'GCOL" & i.ToString & "'," & strTmp

                ' Align 0 is left, 2 is center and 1 is right; right-aligned columns also sort
                ' numerically as floats.
                Select Case lAlign
                    Case 0 '对齐到左边
                        strColModel &= strData & "align:'left'},"
                        strColModel &= vbCrLf
                    Case 2 '对齐到中心
                        strColModel &= strData & "align:'center'},"
                        strColModel &= vbCrLf
                    Case 1 '对齐到右边
                        strColModel &= strData & "align:'right',sorttype:'float'},"
                        strColModel &= vbCrLf
                End Select
            Else
                ' A plain name is wrapped in single quotes, unlike bracketed names, and gets a
                ' colModel with only name and index.
                strColNames &= "'" & strAll & "',"
                strColModel &= "{name:'GCOL" & i.ToString & "',index:'GCOL" & i.ToString & "'}," & vbCrLf
                lColCount = lColCount + 1
                G_oSvc.Sys_WriteDebug("XXXX=", strColNames)
            End If
        Next

        ' Drops the trailing comma from each list; with an empty header nothing is returned, and
        ' the grid then has no column settings.
        If Len(strColNames) > 0 Then
            strColNames = "colNames:[" & Microsoft.VisualBasic.Left(strColNames, Len(strColNames) - 1) & "]," & vbCrLf
            If Len(strColModel) > 0 Then
                strColModel = "colModel:[" & Microsoft.VisualBasic.Left(strColModel, Len(strColModel) - 1) & "]," & vbCrLf
            End If
        End If
        Return strColNames & strColModel
    End Function
    ''' <summary>
    ''' Serializes rows into &lt;rows&gt;&lt;row&gt;&lt;cell&gt; XML, wrapped in an island with id
    ''' xmlDataListViewMy. A null or empty table, or any write error, gives an empty island, so the
    ''' client script always finds the element.
    ''' </summary>
    Private Function MakeToXML(ByRef oData As DataTable, Optional ByVal bWithHead As Boolean = False, Optional ByVal lColFrom As Integer = -1, Optional ByVal lColTo As Integer = -1) As String
        ' A null table gives the empty island before any form list is loaded.
        If oData Is Nothing Then Return "<xml id='xmlDataListViewMy'></xml>"
        Dim oFormList As New SysFormList()
        Dim bCvtOK As Boolean = False
        Dim lFixIndex As Integer
        Dim i As Integer
        Dim j As Integer
        ' Conversion by form field types is used only when InitFormList succeeded and IsCvtFormat
        ' is set; if the reload fails, raw formatting is used instead.
        If m_lFormIdx > 0 And m_bCvtFormat Then
            oFormList.SetService(G_oSvc)
            If oFormList.LoadQueryList(m_lFormIdx, False) Then bCvtOK = True
        End If

        MakeToXML = ""
        ' With no rows, the function skips the writer and returns an empty island.
        If oData.Rows.Count > 0 Then
            lFixIndex = 0
            Dim sbData As StringBuilder = New StringBuilder("")
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.OmitXmlDeclaration = True
            settings.Indent = False
            settings.NewLineOnAttributes = False
            Try
                ' Negative bounds mean "from the first column" and "to the last column"; an upper
                ' bound past the end is reduced to the last column.
                If lColFrom < 0 Then lColFrom = 0
                If lColTo < 0 Or lColTo >= oData.Columns.Count Then lColTo = oData.Columns.Count - 1
                Using writer As XmlWriter = XmlWriter.Create(sbData, settings)
                    writer.WriteStartDocument()
                    writer.WriteStartElement("rows")
                    ' The RowsCount attribute holds the count of data rows and does not include
                    ' the optional caption row.
                    writer.WriteStartAttribute("RowsCount") : writer.WriteValue(oData.Rows.Count.ToString) : writer.WriteEndAttribute()

                    ' With bWithHead, a first row of column captions is written before the data,
                    ' using the same column range.
                    If bWithHead Then 'WithHead 表示是不是需要头部信息
                        lFixIndex = 1
                        writer.WriteStartElement("row")
                        For j = lColFrom To lColTo
                            writer.WriteStartElement("cell") : writer.WriteValue(oData.Columns(j).Caption) : writer.WriteEndElement()
                        Next
                        writer.WriteEndElement()
                    End If
                    For i = 0 To oData.Rows.Count - 1
                        writer.WriteStartElement("row")
                        For j = lColFrom To lColTo

                            writer.WriteStartElement("cell")

                            ' Without conversion, values are trimmed text, except date columns,
                            ' which are written as yyyy-MM-dd.
                            If Not bCvtOK Then
                                If oData.Columns(j).DataType Is GetType(System.DateTime) = False Then
                                    writer.WriteValue(G_oSvc.SB_MyTrim(oData.Rows(i)(j)))
                                Else
                                    ' Dates that are null or not more than one day after
                                    ' 1900-01-01 are left as an empty cell, so placeholder dates
                                    ' show blank; the cell element is still written to keep
                                    ' positions aligned.
                                    If Not IsDBNull(oData.Rows(i)(j)) AndAlso DateDiff("d", CDate("1900-01-01"), CDate(oData.Rows(i)(j))) > 1 Then  '有小于1900-01-01的编码的所以这儿
                                        writer.WriteValue(Format(oData.Rows(i)(j), "yyyy-MM-dd"))
                                    End If
                                End If
                            Else
                                ' The column index j is passed as the form field index, so
                                ' DataTable columns must be in the same order as the form's
                                ' fields.
                                writer.WriteValue(MyConvertValue(oData.Rows(i)(j), j, oFormList))
                            End If
                            writer.WriteEndElement()
                        Next
                        writer.WriteEndElement()
                    Next
                    writer.WriteEndElement()

                    writer.WriteEndDocument()
                    writer.Flush()
                End Using
            Catch ex As Exception
                ' Logs the failing row and column indexes before returning the empty island.
                G_oSvc.Sys_WriteDebug("MakeToXML", ErrorToString() + "**" + Convert.ToString(i) + "**" + Convert.ToString(j))
                Return "<xml id='xmlDataListViewMy'></xml>"
            End Try

            ' The writer fills sbData directly; its text is placed inside the island element.
            Return "<xml id='xmlDataListViewMy'>" & sbData.ToString & "</xml>" & vbCrLf
        Else
            Return "<xml id='xmlDataListViewMy'></xml>"
        End If
    End Function
    ''' <summary>
    ''' Returns the search button only when the &amp;H20 flag is set. The button shows a wait
    ''' indicator and then posts back as a control with ID BtnSearch.
    ''' </summary>
    Private Function GetSearchBtn() As String
        Dim strData As String = ""
        Dim btnSearch As System.Web.UI.WebControls.Button
        Dim strIconClass As String = ""
        If (Me.m_lNewUpdate And &H20) <> 0 Then  '如果需要搜索按钮
            ' A system value can override the icon class; an empty value uses the default Font
            ' Awesome search icon.
            strIconClass = G_oSvc.DB_GetSystemValue(10150)
            If strIconClass.Length = 0 Then strIconClass = "fa fa-search-plus iconBtn"
            ' The Button is created only so the page can produce a postback reference for ID
            ' BtnSearch.
            btnSearch = New System.Web.UI.WebControls.Button()
            btnSearch.ID = "BtnSearch"
            ' bNoDataEnable True leaves the disabled option out, and a fixed 80-pixel width keeps
            ' the search button the same size across pages.
            strData = GetOneAddBtn(0, "BtnSearch", G_oSvc.DB_GetFieldCaption(7004002) & "," & G_oSvc.DB_GetFieldCaption(7004003), strIconClass, "", "G_ShowWaitQry();" & Page.ClientScript.GetPostBackEventReference(btnSearch, ""), True, False, 80)
        End If
        Return strData
    End Function
    ''' <summary>
    ''' Turns the table's last row into "GCOL1:'v1',GCOL2:'v2'" for the grid footer and then removes
    ''' that row. It needs at least one row when bWithTotalRow is True.
    ''' </summary>
    Private Function GetTotalRowString(ByVal bWithTotalRow As Boolean, ByVal oData As DataTable) As String ' 返回总计行和移除最后一行
        Dim strRet As String = ""
        Dim strTmp As String = ""
        Dim strValue As String = ""
        If bWithTotalRow Then
            Dim j As Integer
            For j = 0 To oData.Columns.Count - 1
                ' Each value is trimmed before it is encoded, so padded totals show without
                ' spaces.
                strValue = G_oSvc.SB_MyTrim(oData.Rows(oData.Rows.Count - 1)(j))
                ' Column j maps to GCOLj+1, matching the 1-based names from PricessHeaderString;
                ' JavaScriptStringEncode escapes quotes so a value cannot break the object
                ' literal.
                strTmp &= "GCOL" & (j + 1).ToString & ":'" & HttpUtility.JavaScriptStringEncode(strValue) & "',"
            Next
            ' Removes the trailing comma; a table with no columns returns an empty string.
            If strTmp.Length > 0 Then strRet = Left(strTmp, strTmp.Length - 1)
            ' Removing the row changes the caller's DataTable itself, and m_lRows is lowered with
            ' it so the Excel export row count stays in step.
            oData.Rows.RemoveAt(oData.Rows.Count - 1)
            m_lRows = m_lRows - 1
        End If
        Return strRet
    End Function
    ''' <summary>
    ''' Formats one cell by the data type of form field lCol. A column index past the form's field
    ''' count, or a type not listed below, returns an empty string.
    ''' </summary>
    Private Function MyConvertValue(ByVal oValue As Object, ByVal lCol As Integer, ByVal oFormList As SysFormList) As String ' 根据格式转换数据
        Dim strValue As String = ""
        ' Guards against tables with more columns than the form defines.
        If lCol < oFormList.FieldCount Then
            Select Case oFormList.Fields(lCol).DataType
                Case SysConst.SysFieldTypeConstants.AW_INT32, SysConst.SysFieldTypeConstants.AW_STRING, SysConst.SysFieldTypeConstants.AW_DOUBLE
                    strValue = G_oSvc.SB_MyTrim(CType(oValue, Object))
                ' Hex-type values are turned into a number and shown through the field's master
                ' type conversion.
                Case SysConst.SysFieldTypeConstants.AW_HEX
                    strValue = G_oSvc.CO_ConvertToString(oFormList.Fields(lCol).MstTypeIndex, G_oSvc.SB_MyVal(CType(oValue, Object)))
                Case SysConst.SysFieldTypeConstants.AW_DATE
                    ' Date subtypes 120 and 121 are passed through as trimmed text; other dates
                    ' are turned into a date and shown with GetShowDate.
                    If oFormList.Fields(lCol).SubTypeIndex <> 120 And oFormList.Fields(lCol).SubTypeIndex <> 121 Then
                        strValue = G_oSvc.GetShowDate(G_oSvc.DB_MyDate(oValue))
                    Else
                        strValue = G_oSvc.SB_MyTrim(CType(oValue, Object))
                    End If

                Case SysConst.SysFieldTypeConstants.AW_CURRENCY
                    ' A zero currency value shows as blank. Otherwise FormatText is applied when
                    ' set; for example, 1234.5 with "#,##0.00" gives "1,234.50".
                    If G_oSvc.SB_MyVal(oValue) <> 0 Then
                        If oFormList.Fields(lCol).FormatText <> "" Then
                            strValue = Format(G_oSvc.SB_MyVal(CType(oValue, Object)), CStr(oFormList.Fields(lCol).FormatText))
                        Else
                            strValue = G_oSvc.SB_MyTrim(CType(oValue, Object))
                        End If
                    Else
                        strValue = ""
                    End If
            End Select
        End If
        Return strValue
    End Function
    ''' <summary>
    ''' Returns a header string in the format PricessHeaderString reads, taken from a form list for
    ''' grid type 0 or from a month group otherwise. With Option Strict Off, the integer index goes
    ''' through the String parameter by implicit conversion.
    ''' </summary>
    Private Function GetSubGridHeader(ByVal lGridType As Integer, ByVal lFormList As String) As String
        ' Type 0 loads the form list by index and uses its parameter string 3, as InitFormList
        ' does for the main grid.
        If lGridType = 0 Then
            Dim oFormList As New SysFormList()
            oFormList.SetService(G_oSvc)
            If oFormList.LoadFormList(lFormList) Then
                GetSubGridHeader = oFormList.GetParaString(3, "")
            Else
            End If
        Else
            ' Any other type treats the index as a month group index.
            GetSubGridHeader = GetMonthGrpHeader(lFormList)
        End If
    End Function
    ''' <summary>
    ''' Builds a "caption[width/align]" list from a month group's detail rows, ordered by
    ''' OrderIndex, so it fits PricessHeaderString's parsing.
    ''' </summary>
    Private Function GetMonthGrpHeader(ByVal lMonthIndex As Integer) As String
        Dim strSql As String = ""

        Dim strValue As String = ""
        Dim strTmp As String = ""
        ' The index is an Integer, so only its numeric text goes into the query.
        strSql = "Select * From SysMonthDetail Where MonthGrpIdx=" & lMonthIndex.ToString & " Order By OrderIndex"
        Dim otbData = G_oSvc.DB_ExecSelectSQLTable(strSql, False)
        Dim j As Integer
        For j = 0 To otbData.Rows.Count - 1
            ' A positive caption index is looked up as a caption text; otherwise the row's own
            ' Caption column is used.
            If G_oSvc.SB_MyVal(otbData.Rows(j)("CaptionIdx")) > 0 Then
                strValue = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(otbData.Rows(j)("CaptionIdx")))
            Else
                strValue = G_oSvc.SB_MyTrim(otbData.Rows(j)("Caption"))
            End If
            ' Currency columns get align 1 (right), hex and date columns get 2 (center), and all
            ' others get 0 (left). Widths are copied as stored, in twips.
            Select Case G_oSvc.SB_MyVal(otbData.Rows(j)("FieldType"))
                Case SysConst.SysFieldTypeConstants.AW_CURRENCY
                    strTmp &= strValue & "[" & G_oSvc.SB_MyVal(otbData.Rows(j)("Width")) & "/1" & "],"
                Case SysConst.SysFieldTypeConstants.AW_HEX, SysConst.SysFieldTypeConstants.AW_DATE
                    strTmp &= strValue & "[" & G_oSvc.SB_MyVal(otbData.Rows(j)("Width")) & "/2" & "],"
                Case Else
                    strTmp &= strValue & "[" & G_oSvc.SB_MyVal(otbData.Rows(j)("Width")) & "/0" & "],"
            End Select
        Next

        ' Removes the trailing comma; a group with no rows gives an empty header.
        If strTmp.Length > 0 Then
            strTmp = Left(strTmp, strTmp.Length - 1)
        End If
        Return strTmp
    End Function

End Class
End Namespace
