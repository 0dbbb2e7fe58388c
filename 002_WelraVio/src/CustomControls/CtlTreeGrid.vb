' Renders a server-side web control as a jQuery EasyUI treegrid whose rows load from a data URL,
' plus a search header and a configurable button bar. Render first calls InitSysFormListBtn, which
' reads button rows from the SysFormListBtn table for this form, filters them by visibility script
' and privilege bit, and leaves the button HTML and JavaScript bodies in shared string fields.
' Render then writes the header, the grid's data-options, the button bar, any context-menu HTML
' and a script block. GetOneAddBtn builds each anchor tag, and ProcessDisableBtn and
' SubCvtBtnJSPara post-process the markup and script text.
Imports System.Text
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports System.Web.UI

Namespace CustomControls
Public Class CtlTreeGrid
    Inherits WebControl

    ''' <summary>
    ''' Service object filled during OnInit; every database, encoding, caption and logging call
    ''' below goes through it, so Render and its helpers depend on OnInit having run first.
    ''' </summary>
    Private G_oSvc As SysServer = Nothing

    Private m_bLocked As Boolean = False
    Private m_lFormIndex As Integer
    ''' <summary>
    ''' A value of -1 or less leaves the MatchIdx filter out of the button query; zero or more
    ''' restricts it to rows with that MatchIdx or -1.
    ''' </summary>
    Private m_lMatchIdx As Integer = -1
    ''' <summary>
    ''' When False, Render emits an empty url, so the grid requests no root data on load.
    ''' </summary>
    Private m_bRunning As Boolean = True

    Private m_bDblClickEvent As Boolean = False
    Private m_bCheckBox As Boolean = False
    Private m_bCheckAll As Boolean = False

    ''' <summary>
    ''' The default relative path used both for the initial load and for each node expansion.
    ''' </summary>
    Private m_UrlData As String = "../SysBase/SysData/GetDataTreeGrid.aspx"

    Private m_Method As String = ""
    Private m_lOpType As Integer = 0
    Private m_strAttSQL As String = ""
    Private m_strColumns As String = ""
    Private m_strMenus As String = ""

    Private strSettingAddBtn As String = ""
    Private strSettingAddBody As String = ""

    Private strSettingFunNew As String = ""
    Private strSettingFunUpdate As String = ""
    Private strSettingFunDelete As String = ""
    Private strSettingFunPrint As String = ""

    ''' <summary>
    ''' Ten-slot parameter array (indices 0 to 9) handed to ConvertListViewPara and to the
    ''' visibility scripts, so any placeholder substitution reads from it.
    ''' </summary>
    Private m_ArrPara(9) As Object

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        ' Supplies G_oSvc from the hosting page before any rendering happens.
        G_GetPageSvc(Page, G_oSvc)
    End Sub

    ''' <summary>
    ''' Selects which SysFormListBtn rows are read; values of 1 or less produce no configured
    ''' buttons.
    ''' </summary>
    Public Property FormIndex() As Integer
        Get
            FormIndex = m_lFormIndex
        End Get
        Set(ByVal Value As Integer)
            m_lFormIndex = Value
        End Set
    End Property

    Public Property OpType() As Integer
        Get
            OpType = m_lOpType
        End Get
        Set(ByVal Value As Integer)
            m_lOpType = Value
        End Set
    End Property

    Public Property IsDblClickEvent As Boolean
        Get
            IsDblClickEvent = m_bDblClickEvent
        End Get
        Set(ByVal Value As Boolean)
            m_bDblClickEvent = Value
        End Set
    End Property

    Public Property IsCheckBox() As Boolean
        Get
            Return m_bCheckBox
        End Get
        Set(value As Boolean)
            m_bCheckBox = value
        End Set
    End Property
    Public Property IsCheckAll() As Boolean
        Get
            Return m_bCheckAll
        End Get
        Set(value As Boolean)
            m_bCheckAll = value
        End Set
    End Property
    Public Property MatchIdx() As Integer
        Get
            Return m_lMatchIdx
        End Get
        Set(ByVal Value As Integer)
            m_lMatchIdx = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the array object itself, so callers can fill the parameter slots before Render reads
    ''' them.
    ''' </summary>
    Public ReadOnly Property BtnPara() As Object
        Get
            Return m_ArrPara
        End Get

    End Property
    ''' <summary>
    ''' Passed into every configured button as its lock flag; a locked button gets disabled:true
    ''' unless its row has PrvLockType above zero.
    ''' </summary>
    Public Property Locked() As Boolean
        Get
            Locked = m_bLocked
        End Get
        Set(ByVal Value As Boolean)
            m_bLocked = Value
        End Set
    End Property

    Public Property UrlData() As String
        Get
            UrlData = m_UrlData
        End Get
        Set(ByVal Value As String)
            m_UrlData = Value
        End Set
    End Property

    Public Property Method() As String
        Get
            Method = m_Method
        End Get
        Set(ByVal Value As String)
            m_Method = Value
        End Set
    End Property

    Public Property AttSQL() As String
        Get
            AttSQL = m_strAttSQL
        End Get
        Set(ByVal Value As String)
            m_strAttSQL = Value
        End Set
    End Property
    ''' <summary>
    ''' Inserted verbatim as the EasyUI columns option, so it must already be valid JavaScript array
    ''' text.
    ''' </summary>
    Public Property Columns() As String
        Get
            Columns = m_strColumns
        End Get
        Set(ByVal Value As String)
            m_strColumns = Value
        End Set
    End Property
    ''' <summary>
    ''' HTML written as is after the button bar; a non-empty value also wires onContextMenu, a
    ''' client function the page has to supply.
    ''' </summary>
    Public Property Menus() As String
        Get
            Menus = m_strMenus
        End Get
        Set(ByVal Value As String)
            m_strMenus = Value
        End Set
    End Property

    '列表操作功能引擎是否初始化调用
    Public Property IsRunning() As Boolean
        Get
            IsRunning = m_bRunning
        End Get
        Set(ByVal Value As Boolean)
            m_bRunning = Value
        End Set
    End Property


    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' Must run before any output, because the button bar and script block below read the
        ' fields it fills.
        InitSysFormListBtn()
        Dim strUrlDataFull As String = ""
        ' Example: OpType 3, Method "Load" and an AttSQL value give
        ' "...GetDataTreeGrid.aspx?OpType=3&Method=Load&AttSQL=" followed by the Base64 form of
        ' that AttSQL text.
        If m_bRunning = True Then strUrlDataFull = m_UrlData + "?" + "OpType=" + CStr(m_lOpType) + "&Method=" + m_Method + "&AttSQL=" + G_oSvc.SB_Base64Encode(m_strAttSQL)
        writer.Write("<div data-options=""region:'center',title:''"">")
        writer.Write(GetGridHTMLHead())

        '输出对象开始
        writer.Write("<table id='myTreeGrid' title='' class='easyui-treegrid' style='width:100%;height:100%'")
        ' Everything from here to the closing quote written after onBeforeExpand sits inside one
        ' double-quoted HTML attribute, so the option text written between must use only single
        ' quotes.
        writer.Write(" data-options=""url: '" + strUrlDataFull + "',")
        '于 2016年7月29日   增加检查类型
        If m_bCheckBox Then
            writer.Write("checkbox: true,")
        Else
            writer.Write("checkbox: false,")
        End If
        writer.Write("method: 'get',")
        writer.Write("lines: true,")
        writer.Write("rownumbers: true,")
        writer.Write("idField: 'id',")
        writer.Write("treeField: 'name',")
        If m_strMenus.Length > 0 Then
            writer.Write("onContextMenu: onContextMenu,")
        End If


        writer.Write("columns:" + m_strColumns + ",")

        If Me.m_bDblClickEvent = True Then
            writer.Write("onDblClickRow: function(row){DoEditRow(row);},")
        End If
        ' Before a node expands, the url is switched to the row's own AttSQL and Method
        ' attributes; this URL carries no OpType and adds no Base64 step, so the row data must
        ' hold those values ready to send.
        writer.Write("onBeforeExpand : function(row){if(row){$(this).treegrid('options').url = '" + m_UrlData + "?AttSQL='+row.attributes.AttSQL+'&Method='+row.attributes.Method;}")
        writer.Write("return true;")
        writer.Write("}")
        writer.Write("""")
        writer.Write(">")
        writer.Write("</table>")
        writer.Write("</div>")
        writer.Write("<div data-options=""region:'south'"" style=""height:40px"">")
        Dim strBtn As New StringBuilder("")
        ' Runs the stored button markup through ProcessDisableBtn a second time; an empty result
        ' means no button table is written, while the south region div is still emitted.
        Dim strBtnList = ProcessDisableBtn(strSettingAddBtn)
        If strBtnList.Length > 0 Then
            strBtn.Append("<div>")
            strBtn.Append("<table width ='100%' class='MyCtlLv' cellSpacing='4px'>")
            strBtn.Append("<TR>")
            strBtn.Append("<TD width =10>")
            strBtn.Append("</TD>")
            strBtn.Append("<TD align ='left'>")
            strBtn.Append(strBtnList)
            strBtn.Append("</TD>")
            strBtn.Append("<TD align='right'>")
            strBtn.Append("</TD>")
            strBtn.Append("</TR>")
            strBtn.Append("</table>")
            strBtn.Append("</div>")
        End If
        writer.Write(strBtn.ToString())
        writer.Write("</div>")
        If m_strMenus.Length > 0 Then
            writer.Write(m_strMenus)
        End If
        ' The script block, including the getAllChecked helper, is only written when at least one
        ' visible button supplied a function body.
        If strSettingAddBody.Length > 0 Then
            writer.Write("<script>" + vbCrLf)
            ' getAllChecked collects node-id values of rows whose checkbox has the tree-checkbox1
            ' class and, when iscontains is true, also rows with tree-checkbox2.
            writer.Write("$.extend($.fn.treegrid.methods,{getAllChecked: function (jq, iscontains){")
            writer.Write("var keyValues = new Array();")
            writer.Write("var checkNodes = jq.treegrid('getPanel').find('.tree-checkbox1');")
            writer.Write("for (var i = 0; i < checkNodes.length; i++){var keyValue1 = $($(checkNodes[i]).closest('tr')[0]).attr('node-id');keyValues.push(keyValue1);}")
            writer.Write("if (iscontains) {var childCheckNodes = jq.treegrid('getPanel').find('.tree-checkbox2');for (var i = 0; i < childCheckNodes.length; i++){var keyValue2 = $($(childCheckNodes[i]).closest('tr')[0]).attr('node-id');keyValues.push(keyValue2);}} ")
            writer.Write("return keyValues;")
            writer.Write("}});")
            writer.Write(vbCrLf)
            writer.Write(strSettingAddBody)
            writer.Write("</script>" + vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' 列表 的定制的按钮设置
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitSysFormListBtn()

        Dim lBtnType As Integer = 0
        Dim strFilter As String = ""
        Dim strCaption As String
        Dim strSettingAddBtn1 As New StringBuilder("")
        Dim strSettingAddBody1 As New StringBuilder("")
        Dim strBtnJS As New StringBuilder("")

        Try
            ' Both builders stay empty when FormIndex is 1 or less, so the fields at the end are
            ' reset to empty strings.
            If m_lFormIndex > 1 Then
                strFilter = "Select * from SysFormListBtn Where (FormListIndex=" + CStr(m_lFormIndex) + ") And ValidFlag=1 Order By ListBtnType,OrderIdx"
                If m_lMatchIdx >= 0 Then
                    ' Adds the MatchIdx clause through SB_AddSQLString so that rows tagged for
                    ' every match (-1) remain alongside those for the given index.
                    strFilter = G_oSvc.SB_AddSQLString(strFilter, " And (MatchIdx=" + CStr(m_lMatchIdx) + " OR MatchIdx=-1)")
                End If
                Dim strPara As String
                Dim oResult() As Object
                Dim oSCD As Fennoza.SysScript.SysScript
                Dim lIdx As Integer
                Dim rDt As DataTable
                rDt = G_oSvc.DB_ExecSelectSQLTable(strFilter, False)
                For lIdx = 0 To rDt.Rows.Count - 1
                    Dim IsVisible = True
                    Dim IsEnable = True
                    strPara = G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("VisibleBody"))
                    ' The visibility script first has its placeholders replaced from m_ArrPara; an
                    ' empty result skips the script and leaves the button visible.
                    strPara = ConvertListViewPara(G_oSvc, strPara, m_ArrPara, Me.Page)
                    If strPara.Length > 0 Then
                        ReDim oResult(0)
                        oSCD = New Fennoza.SysScript.SysScript(True)
                        oSCD.SourceCode = strPara
                        Try
                            ' Only a successful run whose first result is False hides the button;
                            ' a script that throws is logged and the button stays visible.
                            If oSCD.Running(G_oSvc, m_ArrPara, oResult) Then
                                If oResult(0) = False Then IsVisible = False
                            End If
                        Catch ex1 As Exception
                            G_oSvc.Sys_WriteDebug("InitSysFormListBtn-ScritpVisible", "BtnID=" + CStr(G_oSvc.SB_MyVal(rDt.Rows(lIdx)("FormListBtnID"))) + "--" + ex1.Message)
                        End Try
                    End If
                    ' A privilege check applies only when either index column is non-zero.
                    ' Example: PrvBtnBitIdx 3 gives mask 2^3 = 8; a privilege value of 12 has that
                    ' bit set and keeps the button, while 4 gives 0 and hides it.
                    If (G_oSvc.SB_MyVal(rDt.Rows(lIdx)("PrvBtnValIdx")) + G_oSvc.SB_MyVal(rDt.Rows(lIdx)("PrvBtnBitIdx"))) > 0 Then
                        If (G_oSvc.PV_GetPreviligeValue(G_oSvc.SB_MyVal(rDt.Rows(lIdx)("PrvBtnValIdx"))) And (2 ^ G_oSvc.SB_MyVal(rDt.Rows(lIdx)("PrvBtnBitIdx")))) = 0 Then IsVisible = False
                    End If
                    ' IsEnable is False only for DisableType 0, and it reaches GetOneAddBtn as
                    ' bNoDataEnable; all other types leave it True.
                    If G_oSvc.SB_MyVal(rDt.Rows(lIdx)("DisableType")) = 0 Then
                        'NoData="0"
                        'Alway="1"
                        'HasGridContentAND="2"
                        'NoDataSelect="3"
                        IsEnable = False
                    End If
                    Select Case G_oSvc.SB_MyVal(rDt.Rows(lIdx)("ListBtnType"))
                        Case 0
                            If IsVisible Then
                                ' Caption and title come from the field-caption table when their
                                ' index is above 1, otherwise from the literal column text.
                                If G_oSvc.SB_MyVal(rDt.Rows(lIdx)("BtnCaptionIdx")) > 1 Then
                                    strCaption = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(rDt.Rows(lIdx)("BtnCaptionIdx")))
                                Else
                                    strCaption = G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("BtnCaption"))
                                End If
                                Dim strTitle As String
                                If G_oSvc.SB_MyVal(rDt.Rows(lIdx)("BtnTitleIdx")) > 1 Then
                                    strTitle = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(rDt.Rows(lIdx)("BtnTitleIdx")))
                                Else
                                    strTitle = G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("BtnTitle"))
                                End If
                                Dim strMenuType As String
                                Dim strExternal As String
                                strMenuType = G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("BtnMenuType"))
                                ' With no menu type the button is a plain link button; otherwise
                                ' it becomes a split button tied to an element with id "mnu" plus
                                ' the FormListBtnID, which the Menus HTML would have to provide.
                                If strMenuType.Length = 0 Then
                                    ' Caption and title travel as one comma-joined string that
                                    ' GetOneAddBtn splits back into items 1 and 2.
                                    strSettingAddBtn1.Append(ProcessDisableBtn(GetOneAddBtn(0, G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("BtnName")), strCaption & "," & strTitle, G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("BtnImg")), "", G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("FunctionName")), IsEnable, m_bLocked, 0, G_oSvc.SB_MyVal(rDt.Rows(lIdx)("PrvLockType")) > 0)))
                                Else
                                    Dim strMenuID As String = "mnu" + G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("FormListBtnID"))
                                    strExternal = ",menu:'#" + strMenuID + "'"
                                    strSettingAddBtn1.Append(ProcessDisableBtn(GetOneAddBtn(1, G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("BtnName")), strCaption & "," & strTitle, G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("BtnImg")), strExternal, G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("FunctionName")), IsEnable, m_bLocked, 0, G_oSvc.SB_MyVal(rDt.Rows(lIdx)("PrvLockType")) > 0)))
                                End If
                            End If
                        ' Types 1, 2, 4 and 6 only record a function name; since rows arrive
                        ' ordered by ListBtnType then OrderIdx, the last visible row of each type
                        ' is the one kept.
                        Case 1
                            If IsVisible Then
                                strSettingFunNew = G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("FunctionName"))
                            End If
                        Case 2
                            If IsVisible Then
                                strSettingFunUpdate = G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("FunctionName"))
                            End If
                        Case 4
                            If IsVisible Then
                                strSettingFunDelete = G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("FunctionName"))
                            End If
                        Case 6
                            If IsVisible Then
                                strSettingFunPrint = G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("FunctionName"))
                            End If
                        Case Else
                    End Select
                    Dim strBody As String
                    strBody = G_oSvc.SB_MyTrim(rDt.Rows(lIdx)("FunctionBody"))
                    ' The function body is gathered for any visible row, whatever its ListBtnType,
                    ' and hidden rows contribute no script.
                    If IsVisible And strBody.Length > 0 Then
                        strBody = SubCvtBtnJSPara(strBody, rDt.Rows(lIdx)("FormListBtnID"))
                        ' Print placeholders have no context in this grid, so @PrtIdx@ becomes -1
                        ' and @PrtSQL@ becomes empty before the general parameter conversion.
                        strBody = Replace(strBody, "@PrtIdx@", CStr(-1))
                        strBody = Replace(strBody, "@PrtSQL@", "")
                        strBody = ConvertListViewPara(G_oSvc, strBody, m_ArrPara, Me.Page)
                        strSettingAddBody1.Append(strBody + vbCrLf)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any failure, including a missing table, is logged here; whatever was appended before
            ' the failure is still published below.
            G_oSvc.Sys_WriteDebug("SvrCtrol-InitSysFormListBtn", "未找到SysFormListBtn表！" + ex.Message)
        End Try
        ' The fields are assigned outside the Try, so they always reflect this call's result
        ' rather than an earlier render.
        strSettingAddBtn = strSettingAddBtn1.ToString
        strSettingAddBody = strSettingAddBody1.ToString
    End Sub
    ''' <summary>
    ''' Builds one EasyUI anchor. Example: icon "fa x", no lock, bNoDataEnable False and
    ''' strDataOption ",menu:'#mnu5'" give data-options "iconCls:'fa
    ''' x',disabled:false,menu:'#mnu5'".
    ''' </summary>
    Private Function GetOneAddBtn(ByVal lBtnType As Integer, ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strIconCss As String, ByVal strDataOption As String, ByVal strClickFun As String, ByVal bNoDataEnable As Boolean, ByVal bPrvLocked As Boolean, ByVal lWidth As Integer, Optional ByVal bNeverLock As Boolean = False) As String
        Dim strSplit As String
        Dim strClass As String
        Dim OutputStr As String = ""
        Dim strStyle As String = ""
        Dim strMenuType As String = ""

        strClass = ""
        strSplit = ""
        Dim strCaption As String
        Dim strTitle As String

        ' The onclick attribute is single-quoted, so single quotes in the handler become double
        ' quotes to keep the attribute intact.
        strClickFun = strClickFun.Replace("'", """")
        strCaption = G_oSvc.SB_SeperateGetItem(strBtnCap, 1, ",")
        strTitle = G_oSvc.SB_SeperateGetItem(strBtnCap, 2, ",")
        If Len(strTitle) > 0 Then
            strTitle = " Title='" + strTitle + "'"
        End If

        Dim bEditValid As Boolean
        ' Locking disables the button unless bNeverLock is set, which overrides the lock
        ' completely.
        bEditValid = bPrvLocked
        If bNeverLock Then bEditValid = False

        If strIconCss.Length > 0 Then
            strIconCss = "iconCls:'" + strIconCss + "'"
        End If

        If bEditValid Then
            If strIconCss.Length > 0 Then
                strIconCss = strIconCss + ","
            End If
            strIconCss += "disabled:true"
        Else
            ' When bNoDataEnable is True and the button is not locked, no disabled flag is written
            ' at all, leaving EasyUI's default.
            If bNoDataEnable = False Then
                If strIconCss.Length > 0 Then
                    strIconCss = strIconCss + ","
                End If
                strIconCss += "disabled:false"
            End If
        End If

        ' strDataOption is appended with no separator added, so callers pass it with its own
        ' leading comma.
        strIconCss += strDataOption

        strStyle = ""
        If lWidth > 0 Then
            strStyle = "style='width:" + CStr(lWidth) + "px'"
        End If

        strClass = "easyui-linkbutton"
        ' Type 1 produces a split button; every other value produces a link button.
        Select Case lBtnType
            Case 1
                strClass = "easyui-splitbutton"
        End Select
        OutputStr += "<a href='#' class='" + strClass + "'" + strTitle + " data-options=""" + strIconCss + """ id='" + strBtnName + "' " + strStyle + " onclick='" + strClickFun + "' name='" + strBtnName + "'>" + strCaption + "</a>" + vbCrLf


        Return OutputStr
    End Function
    ''' <summary>
    ''' 处理按钮的可操作状态
    ''' </summary>
    ''' <param name="strBtn"></param>
    ''' <returns></returns>
    Private Function ProcessDisableBtn(ByVal strBtn As String) As String
        If strBtn.Length = 0 Then
            Return ""
        Else
            Dim strOutput As String = strBtn
            Dim bEditValid As Boolean = True
            ' bEditValid is always True here, so every "disabled:false" in the text becomes
            ' "disabled:true"; buttons from GetOneAddBtn that carried disabled:false therefore
            ' render disabled.
            If bEditValid Then strOutput = Replace(strOutput, "disabled:false", "disabled:true")
            Return strOutput
        End If
    End Function
    ''' <summary>
    ''' 将定制页面的参数按钮ID转化为实际参数
    ''' </summary>
    ''' <param name="strJSScript"></param>
    ''' <param name="lBtnID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SubCvtBtnJSPara(ByVal strJSScript As String, ByVal lBtnID As Integer) As String
        Dim strOut As String = ""
        ' @BtnID@ is substituted first; if the rest fails, the catch returns the untouched input,
        ' without this substitution.
        Dim strPercent As String = Replace(strJSScript, "@BtnID@", lBtnID.ToString)
        Try
            ' Splitting on "@DBCap(" without regard to case leaves each later piece starting with
            ' a field id followed by ")@".
            Dim strArr() As String = System.Text.RegularExpressions.Regex.Split(strPercent, "\@DBCap\(", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim lIdx As Integer
            Dim lEndPos As Integer = -1
            Dim strTmp As String = ""
            Dim lFieldId As Integer
            For lIdx = 0 To strArr.Length - 1
                ' Example: "alert('@DBCap(123)@ ok')" splits into "alert('" and "123)@ ok')";
                ' InStr finds ")@" at 4, Left gives "123", and Right keeps the last 10-4-1 = 5
                ' characters " ok')".
                lEndPos = InStr(1, strArr(lIdx), ")@")
                If lEndPos > 0 Then
                    strTmp = Left(strArr(lIdx), lEndPos - 1)
                    lFieldId = G_oSvc.SB_MyVal(strTmp)
                    strTmp = Right(strArr(lIdx), strArr(lIdx).Length - lEndPos - 1)
                    ' Ids of 1 or less drop the marker and insert nothing in its place.
                    If lFieldId > 1 Then
                        strTmp = G_oSvc.DB_GetFieldCaption(lFieldId) + strTmp
                    End If
                Else
                    strTmp = strArr(lIdx)
                End If
                ' Pieces are joined back in order, so text between markers is kept as is.
                strOut += strTmp
            Next
        Catch ex As Exception
            strOut = strJSScript
            G_oSvc.Sys_WriteDebug("ListView-SubCvtBtnJSPara", "BtnID=" + CStr(lBtnID) + "   " + strJSScript)
        End Try
        Return strOut
    End Function

    ''' <summary>
    ''' Builds the row above the grid that holds the search and reset buttons.
    ''' </summary>
    Private Function GetGridHTMLHead() As String
        Dim strOut As New StringBuilder("")
        strOut.Append("<table width ='100%' height=25 class='MyCtlLv'>")
        strOut.Append("<TR>")
        strOut.Append("<TD width =10></TD>")
        strOut.Append("<TD align ='left'>")
        strOut.Append(GetSearchBtn())
        strOut.Append("</TD>")
        strOut.Append("</TR>")
        strOut.Append("</table>")
        Return strOut.ToString
    End Function
    Private Function GetSearchBtn() As String
        Dim btnForQry As Button
        Dim strOut As New StringBuilder("")
        Dim strBtnIcon As String = ""
        ' System value 10150 can override the search icon; an empty value falls back to the
        ' default classes.
        strBtnIcon = G_oSvc.DB_GetSystemValue(10150)
        If strBtnIcon.Length = 0 Then strBtnIcon = "fa fa-search-plus iconBtn"
        ' This Button is never added to the control tree; it only supplies an ID for
        ' GetPostBackEventReference, so the click posts back under the name BtnSearch.
        btnForQry = New Button
        btnForQry.ID = "BtnSearch"
        ' The click first disables the search link button, so the same query cannot be resubmitted
        ' while the postback is running.
        strOut.Append(GetOneAddBtn(0, "BtnSearch", G_oSvc.DB_GetFieldCaption(7004002) & "," & G_oSvc.DB_GetFieldCaption(7004003), strBtnIcon, "", CStr(IIf(False, "G_ShowWaitQry();", "")) & "$('#BtnSearch').linkbutton('disable');" & Page.ClientScript.GetPostBackEventReference(btnForQry, ""), True, False, 80))
        strBtnIcon = G_oSvc.DB_GetSystemValue(10151)
        If strBtnIcon.Length = 0 Then strBtnIcon = "fa fa-recycle iconBtn"
        ' The reset button is added only when system value 10104 is above zero; its click calls a
        ' client QueryClear function.
        If G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10104)) > 0 Then
            strOut.Append(GetOneAddBtn(0, "BtnQryReset", G_oSvc.DB_GetFieldCaption(7003996) & "," & G_oSvc.DB_GetFieldCaption(7003997), strBtnIcon, "", "QueryClear()", True, False, 0))
        End If

        strBtnIcon = G_oSvc.DB_GetSystemValue(10159)
        If strBtnIcon.Length = 0 Then strBtnIcon = "fa fa-search-plus iconBtn"

        ' Header buttons skip ProcessDisableBtn, so they stay enabled while the bottom bar buttons
        ' do not.
        strOut.Append("&nbsp;&nbsp;&nbsp;&nbsp;")
        Return strOut.ToString

    End Function
End Class
End Namespace
