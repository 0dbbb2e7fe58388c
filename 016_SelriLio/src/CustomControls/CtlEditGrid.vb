' Renders an editable grid on top of the HTML list base, as an easyui datagrid driven by a
' client-side oEditGrid object. Properties, FormPrv/Locked and AddBtn gather save/delete URLs,
' operation types, permission flags and custom button markup. OnInit adds a hidden "ctlXml" field.
' OnPreRender derives the client ids and copies Xml into that field. Render then writes the table,
' the startup script, the toolbar and the hidden field. On postback, LoadPostData reads the field
' back into Xml, which ChangeData turns into a DataSet.
Imports CalvoBex
Imports ADODB
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Text

Imports System.Collections.Specialized

Namespace CustomControls
Public Class CtlEditGrid
    Inherits CtlListHTML
    Implements IPostBackDataHandler

    ''' <summary>
    ''' These placeholders sit inside custom button markup until ProcessDisableBtn swaps each one
    ''' for "true" or "false" at render.
    ''' </summary>
    Private Const conBtnNoDataLocked As String = "%<disabled>%"
    Private Const conBtnPrvLocked As String = "%<prvdisabled>%"

    Private bPrvAllDisable As String = False
    Private bDisableUpdate As String = False
    Private bDisableDelete As String = False
    Private bDisableNew As Boolean = False
    Private m_lListPrv As SysConst.PrvFormOperatorConstants = SysConst.PrvFormOperatorConstants.conPrvAllEnable

    Private Const conBtnEasyUIClass As String = "easyui-linkbutton"
    ''' <summary>
    ''' Holds the anchor tags appended by AddBtn, with their placeholders still unresolved until
    ''' GetToolBar runs.
    ''' </summary>
    Dim m_strAddBtn As String = ""    '添加的自定义按钮数组
    Dim m_strXml As String = "" 'EditGrid的XML变量脏数据，包括脏数据xml和原数据
    Private m_ctlHidden As HiddenField
    ''' <summary>
    ''' 保存时调用的js事件,默认走G_EditGrid.saveData
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_strSaveEvent As String = "G_EditGrid.saveData"
    ''' <summary>
    ''' 保存URL,默认走公共保存
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_strURLSave As String = "../SysForm/SysEditGridSave.aspx"
    ''' <summary>
    ''' 保存URL参数
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_strURLParaSave As String = ""
    ''' <summary>
    ''' 删除URL,默认走公共删除
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_strURLDelete As String = "../SysForm/SysObjDelete.aspx"
    ''' <summary>
    ''' 删除操作类型，默认与FormIndex一致
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_lDelOpType As Int32 = -1
    ''' <summary>
    ''' 保存操作类型，默认与FormIndex一致
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_lSaveOpType As Int32 = -1

    ''' <summary>
    ''' Assigned in OnPreRender. The datagrid script in Render and the toolbar div in GetToolBar
    ''' both use it, so they need prerender to have run first.
    ''' </summary>
    Private m_strToolBarID As String = ""
    ''' <summary>
    ''' 保存时调用的js事件
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Property SaveEvent() As String
        Get
            SaveEvent = m_strSaveEvent
        End Get
        Set(ByVal Value As String)
            m_strSaveEvent = Value
        End Set
    End Property

    Private m_lFmtIndex As Integer = 0

    ''' <summary>
    ''' Bit flags read by GetToolBar: 2 adds an add button, 16 a remove button and 4 a save button.
    ''' For example, 22 shows all three. A negative value is clamped to 0 only for the save test, so
    ''' -1 still shows add and remove but not save.
    ''' </summary>
    Public Property DoNewUpdate() As Integer
        Get
            DoNewUpdate = m_lNewUpdate
        End Get
        Set(ByVal Value As Integer)
            m_lNewUpdate = Value
        End Set
    End Property
    ''' <summary>
    ''' Edit Grid的脏数据，包括更新、删除和新增的数据
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Xml() As String
        Get
            Return m_strXml
        End Get
        Set(ByVal Value As String)
            m_strXml = Value
        End Set
    End Property

    ''' <summary>
    ''' The stored XML is parsed again on every read, so each access returns a new DataSet.
    ''' </summary>
    Public ReadOnly Property ChangeData() As DataSet
        Get
            Dim ds As DataSet
            ds = modCtlCommon.ConvertXMLToDataSet(m_strXml)

            Return ds
        End Get
    End Property
    ''' <summary>
    ''' 检查下标是否有效
    ''' </summary>
    ''' <param name="lIdx"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsColValid(ByVal lIdx As Integer) As Boolean
        ' An index outside 0 to Columns.Count-1 falls through to the Boolean default, False.
        If lIdx >= 0 And lIdx < Columns.Count Then
            Return True
        End If
    End Function

    Dim m_bAllNew As Boolean = False


#Region "保存URL及操作类型 删除URL及操作类型"
    ''' <summary>
    ''' 是否全部都可以新增
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsAllNew() As Boolean
        Get
            IsAllNew = m_bAllNew
        End Get
        Set(ByVal Value As Boolean)
            m_bAllNew = Value
        End Set
    End Property

    ''' <summary>
    ''' 保存URL,默认走公共保存
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property URLSave() As String
        Get
            URLSave = m_strURLSave
        End Get
        Set(ByVal Value As String)
            m_strURLSave = Value
        End Set
    End Property

    ''' <summary>
    ''' 保存URL参数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property URLParaSave() As String
        Get
            URLParaSave = m_strURLParaSave
        End Get
        Set(ByVal Value As String)
            m_strURLParaSave = Value
        End Set
    End Property

    ''' <summary>
    ''' 删除URL,默认走公共删除
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property URLDelete() As String
        Get
            URLDelete = m_strURLDelete
        End Get
        Set(ByVal Value As String)
            m_strURLDelete = Value
        End Set
    End Property

    ''' <summary>
    ''' 删除操作类型，默认与FormIndex一致
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DelOpType() As Integer
        Get
            DelOpType = m_lDelOpType
        End Get
        Set(ByVal Value As Integer)
            m_lDelOpType = Value
        End Set
    End Property

    ''' <summary>
    ''' 保存操作类型，默认与FormIndex一致
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SaveOpType() As Integer
        Get
            SaveOpType = m_lSaveOpType
        End Get
        Set(ByVal Value As Integer)
            m_lSaveOpType = Value
        End Set
    End Property

    Dim m_lMTType As Int32 = 0

    Public Property MTType() As Integer
        Get
            MTType = m_lMTType
        End Get
        Set(ByVal Value As Integer)
            m_lMTType = Value
        End Set
    End Property

    Dim m_eToolbarPosition As EEditGridToolbarPosition = EEditGridToolbarPosition.BottomRight
    Public Property ToolbarPosition() As EEditGridToolbarPosition
        Get
            Return m_eToolbarPosition
        End Get
        Set(ByVal value As EEditGridToolbarPosition)
            m_eToolbarPosition = value
        End Set
    End Property

    ''' <summary>
    ''' The member name is emitted as the datagrid's toolbarPosition through ToString. The two Right
    ''' values also right-align the toolbar div.
    ''' </summary>
    Public Enum EEditGridToolbarPosition
        BottomLeft = 0
        BottomRight = 1
        TopLeft = 2
        TopRight = 3
    End Enum


#End Region

    ''' <summary>
    ''' The setter only ever sets disable flags to True and never clears them. A later change back
    ''' to conPrvAllEnable therefore leaves earlier restrictions in place. conPrvAllDisable also
    ''' clears Running, which makes ProcessDisableBtn treat the grid as having no data.
    ''' </summary>
    Public Property FormPrv() As Integer
        Get
            FormPrv = m_lListPrv
        End Get
        Set(ByVal Value As Integer)
            m_lListPrv = Value
            Select Case m_lListPrv
                Case SysConst.PrvFormOperatorConstants.conPrvAllEnable
                    '不做任何处理
                Case SysConst.PrvFormOperatorConstants.conPrvHideUpdate
                    bDisableDelete = True
                Case SysConst.PrvFormOperatorConstants.conPrvAllDisable
                    bPrvAllDisable = True
                    Running = False
                Case SysConst.PrvFormOperatorConstants.conPrvReadOnly
                    bDisableUpdate = True
                    bDisableDelete = True
                    bDisableNew = True
            End Select


        End Set
    End Property


    ''' <summary>
    ''' Locking forces read-only permissions as well. Unlocking only resets the base flag and leaves
    ''' the disable flags set. While locked, Render emits no row or cell edit handlers and
    ''' GetToolBar emits an empty toolbar.
    ''' </summary>
    Public Shadows Property Locked() As Boolean
        Get
            Locked = MyBase.Locked
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Locked = Value
            If Value Then
                FormPrv = SysConst.PrvFormOperatorConstants.conPrvReadOnly
                bDisableUpdate = True
                bDisableDelete = True
                bDisableNew = True
            End If
        End Set
    End Property

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
        FormDataGrid = True
        ShowRowNumber = True

        ' The hidden field is created as a child in OnInit so it exists when OnPreRender fills it
        ' and when LoadPostData reads it.
        m_ctlHidden = New HiddenField()
        m_ctlHidden.ID = "ctlXml"
        Controls.Add(m_ctlHidden)

    End Sub


    ''' <summary>
    ''' Page_Load
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        ' Both ids are derived from ClientID. The "_eg" name becomes a page-level JavaScript
        ' variable holding this grid's oEditGrid.
        m_strToolBarID = Me.ClientID & "_tb"
        m_strEditGridJSID = Me.ClientID & "_eg"
        m_ctlHidden.Value = m_strXml
    End Sub


    ''' <summary>
    ''' 按优先级别自己呈现
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)

        ' Any error in rendering jumps to L0, which logs it and returns, so the output can be cut
        ' off partway.
        On Error GoTo L0
        WriteTable(writer, True)

        '保存和删除操作类型如果未自定义，则默认为与FormIndex一致
        If m_lDelOpType = -1 Then m_lDelOpType = FormIndex
        ' A -1 operation type falls back to FormIndex here, and that value is stored back into the
        ' field.
        If m_lSaveOpType = -1 Then m_lSaveOpType = FormIndex

        Dim lFilter As String = ""
        Dim strDelID As String = ""
        Dim strAfterCellEdit As String = ""
        Dim strLastRowEdit As String = ""

        ' Looks up the first SysFormListBtn row for this form with ListBtnType 4 and passes its
        ' FormListBtnID to the client as btnDelID. It stays empty when FormIndex is not positive
        ' or no row matches.
        If FormIndex > 0 Then
            Dim strSQL As String = "Select Top 1 * from SysFormListBtn Where FormListIndex=" & FormIndex & " And ListBtnType=4"
            Dim rs As Recordset = Svc.DB_ExecSelectSQL(strSQL, False)
            If Not rs.EOF And Not rs.BOF Then
                rs.MoveFirst()
                strDelID = rs.Fields("FormListBtnID").Value.ToString()
            End If
            rs.Close()
        End If

        If m_strDelEvent <> "" Then
            ' The configured delete script becomes the body of a delEvent function that receives
            ' the row data and a callback.
            lFilter = lFilter & "G_EditGrid.options.delEvent=function(rowData,callback){" & m_strDelEvent & ";};"
        End If

        '自定义保存事件
        If m_strSaveEvent <> "" Then
            lFilter = lFilter & "G_EditGrid.options.saveEvent=" & m_strSaveEvent & ";"
        End If
        ' Click handlers are attached only for an unlocked grid. They first point G_EditGrid at
        ' this grid and then start editing.
        If Not MyBase.Locked Then
            strAfterCellEdit = "G_EditGrid=" & m_strEditGridJSID & ";" & "G_EditGrid.editRow(idx);"
            strLastRowEdit = "G_EditGrid=" & m_strEditGridJSID & ";" & "G_EditGrid.editCell(idx,field,val);"

        End If

        Dim strSetData As String = ""

        ' The script declares the grid variable, then on page ready builds the datagrid from the
        ' JSON rows and creates oEditGrid. It assigns G_EditGrid before appending lFilter and
        ' strSetData, because those statements act on G_EditGrid.
        Dim strScript As String

        m_strXml = ""

        If m_strXml = "" Then
            strSetData = "G_EditGrid.setXml();"
        End If

        'txt_FormIndex等该有的默认控件要自己加回去
        strScript = "var " & m_strEditGridJSID & ";$(function(){" & vbCrLf _
                & "$('#" & Me.ClientID & "').datagrid({" _
                & "data:" & GetJsonData(True) & "," _
                & "singleSelect:true," _
                & "toolbar: '#" & m_strToolBarID & "'," _
                & "toolbarPosition: '" & m_eToolbarPosition.ToString & "'," _
                & "onClickRow:function(idx){" & strAfterCellEdit & "}," _
                & "onClickCell:function(idx,field,val){" & strLastRowEdit & "}," _
                & "onLoadSuccess:function(data){" & GetFrozeRow() & "initListHtml(""" & Me.ClientID & """);}," _
                & GetOptions(TextClientID, "", False) & "});" & vbCrLf _
                & m_strEditGridJSID & "=new oEditGrid({id:'" & Me.ClientID & "',btnDelID:'" & strDelID & "',keyFieldName:'" & KeyFieldName & "',isAllNew:" & m_bAllNew.ToString.ToLower & ",lockRows:[],saveUrl:'" & m_strURLSave & "',saveUrlPara:'" & m_strURLParaSave & "',saveOpType:" & m_lSaveOpType & ",deleteUrl:'" & m_strURLDelete & "',deleteOpType:" & m_lDelOpType & ",mtType:" & m_lMTType & "});G_EditGrid=" & m_strEditGridJSID & ";" & lFilter & strSetData & "});"


        Dim objGuid As Guid = Guid.NewGuid
        RunScript(objGuid.ToString, strScript)
        ' The helper scripts are registered under fixed names, while the grid script above gets a
        ' fresh GUID as its key.
        RunScript("CvtFDScript", GetHTMLCvtFDScript(oForm))
        RunScript("ChkAllScript", GetHTMLChkAllScript())
        RunScript("ReloadScript", GetHTMLReloadScript())

        InitSysFormListBtn(Page)

        ' The toolbar div is written after the table so the datagrid's toolbar selector can find
        ' it. The hidden field is rendered explicitly because this Render override does not render
        ' children.
        writer.Write(GetToolBar())

        m_ctlHidden.RenderControl(writer)
        Exit Sub
L0:
        Svc.Sys_WriteDebug("CtlEditGrid Render", ErrorToString)
    End Sub
    ''' <summary>
    ''' For example, with Running true, rows present and bDisableUpdate false, "%&lt;disabled&gt;%
    ''' || %&lt;prvdisabled&gt;% || false" becomes "false || false || false".
    ''' </summary>
    Private Function ProcessDisableBtn(ByVal strBtn As String) As String
        If strBtn.Length = 0 Then Return ""

        Dim strCurtBtn As String
        Dim strTemp As String = ""

        If Running And oForm.RowCount > 0 Then
            strTemp = Replace(strBtn, conBtnNoDataLocked, "false") '页面加载完毕 操作图标可用
        Else
            strTemp = Replace(strBtn, conBtnNoDataLocked, "true") '页面未加载完毕或者无数据时 操作图标不能用，因为没有选中行
        End If

        If bDisableUpdate = False Then
            strTemp = Replace(strTemp, conBtnPrvLocked, "false")
        Else
            strTemp = Replace(strTemp, conBtnPrvLocked, "true") '只读应用 操作图标不能用
        End If

        strCurtBtn = strTemp

        ProcessDisableBtn = strCurtBtn
    End Function

    ''' <summary>
    ''' 添加自定义按钮
    ''' </summary>
    ''' <param name="strBtnName"></param>
    ''' <param name="strBtnCap"></param>
    ''' <param name="bNoDataEnable">无数据时是否可用，true不置灰，false:置灰</param>
    ''' <param name="strClickFun"></param>
    ''' <param name="bPrvLocked"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String, ByVal bNoDataEnable As Boolean, Optional ByVal bPrvLocked As Boolean = True) As Boolean
        ' This shorter overload adds a button with no access key and no icon.
        Return AddBtn(strBtnName, strBtnCap, "", "", strClickFun, bNoDataEnable, bPrvLocked)
    End Function
    Public Function AddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strAccessKey As String, ByVal strIconCss As String, ByVal strClickFun As String, ByVal bNoDataEnable As Boolean, Optional ByVal bPrvLocked As Boolean = True) As Boolean
        ' Returns False and adds nothing when GetAWErrorValue(Svc) is 5.
        If GetAWErrorValue(Svc) = 5 Then Return False
        m_strAddBtn = m_strAddBtn & GetOneAddBtn(strBtnName, strBtnCap, strAccessKey, strIconCss, strClickFun, bNoDataEnable, bPrvLocked)
        Return True
    End Function

    Private Function GetOneAddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strAccessKey As String, ByVal strIconCss As String, ByVal strClickFun As String, ByVal bUnLocked As Boolean, ByVal bPrvLocked As Boolean) As String
        Dim strAddBtns As String = ""
        Dim strCurtBtn As String
        Dim strCap As String = ""
        Dim strDisable As String = ""
        Dim strTitle As String = ""

        ' Single quotes become double quotes because the onclick attribute below is delimited with
        ' single quotes.
        strClickFun = strClickFun.Replace("'", """")
        ' The caption text is comma separated: item 1 is the label and item 2 the tooltip. For
        ' example, "Export,Export rows" gives the label Export and Title='Export rows'.
        strCap = Svc.SB_SeperateGetItem(strBtnCap, 1, ",")
        strTitle = Svc.SB_SeperateGetItem(strBtnCap, 2, ",")

        If Len(strTitle) > 0 Then
            strTitle = "Title='" & strTitle & "'"
        End If

        ' A button that must stay usable without data gets a literal false. Otherwise it gets the
        ' placeholder, which ProcessDisableBtn resolves from Running and the row count.
        If bUnLocked = False Then
            strDisable = conBtnNoDataLocked
        Else
            strDisable = "false"
        End If

        If bPrvLocked = True Then
            ' Builds the abbrdisabled expression; e.g. "%<disabled>% || %<prvdisabled>% || false",
            ' which becomes "true || false || false" at render.
            strDisable = strDisable & " || " & conBtnPrvLocked
        Else
            strDisable = strDisable & " || " & "false"
        End If

        ' bPrvAllDisable adds a final term that can force the whole expression true.
        If bPrvAllDisable = True Then
            strDisable = strDisable & " || " & "true"
        Else
            strDisable = strDisable & " || " & "false"
        End If

        ' For example, an icon name of "Save" becomes iconCls:'icon-save'.
        If strIconCss <> "" Then
            strIconCss = "iconCls:'icon-" & strIconCss.ToLower & "'"
        End If
        strAddBtns = strAddBtns & "<a href='javascript:void(0)' accesskey='" & strAccessKey & "' class='" & conBtnEasyUIClass & "'" & strTitle & " data-options=""" & strIconCss & ",plain:true"" abbrdisabled='" & strDisable & "' id='" & strBtnName & "' onclick='" & strClickFun & "' name='" & strBtnName & "'>" & strCap & "</a>" & vbCrLf

        strCurtBtn = strAddBtns

        GetOneAddBtn = strCurtBtn

    End Function
    ''' <summary>
    ''' Buttons are emitted in this order: custom buttons, then add, remove and save by the
    ''' DoNewUpdate bits, then ButtonOperator filter buttons after a spacer.
    ''' </summary>
    Private Function GetToolBar()
        Dim i As Integer = 0

        Dim strAddBtns As String = ProcessDisableBtn(m_strAddBtn)

        Dim sb As New StringBuilder
        Dim strAlign As String = ""

        If Me.m_eToolbarPosition = EEditGridToolbarPosition.BottomRight Or Me.m_eToolbarPosition = EEditGridToolbarPosition.TopRight Then
            strAlign = "text-align:right;"

        End If

        sb.AppendLine("<div id='" & m_strToolBarID & "' style='height:auto;" & strAlign & "'>")
        ' A locked grid still gets the empty div, so the datagrid's toolbar selector still
        ' resolves.
        If MyBase.Locked Then Return sb.AppendLine("</div>" & vbCrLf).ToString()
        sb.AppendLine(strAddBtns)

        If (m_lNewUpdate And 2L) <> 0 Then
            sb.AppendLine(GetToolBarBtn(Svc.DB_GetFieldCaption(7004000), "add", "add()"))
        End If
        If (m_lNewUpdate And 16L) <> 0 Then
            sb.AppendLine(GetToolBarBtn(Svc.DB_GetFieldCaption(7004016), "remove", "del()"))
        End If
        Dim lNewDo As Integer = m_lNewUpdate
        If lNewDo < 0 Then
            lNewDo = 0
        End If
        If (lNewDo And 4L) <> 0 Then
            sb.AppendLine(GetToolBarBtn(Svc.DB_GetFieldCaption(7004020), "save", "save()"))
        End If

        If Me.ButtonOperator.Count > 0 Then
            sb.AppendLine("&nbsp;&nbsp;&nbsp;")
        End If
        For i = 0 To Me.ButtonOperator.Count - 1
            sb.AppendLine(GetFilterBtn(ButtonOperator(i), False))
        Next

        sb.AppendLine("</div>" & vbCrLf)

        Return sb.ToString

    End Function
    ''' <summary>
    ''' Each onclick first points G_EditGrid at this grid, so shared client functions act on the
    ''' right grid when a page holds several.
    ''' </summary>
    Private Function GetToolBarBtn(ByVal strCaption As String, ByVal strIcon As String, ByVal strEvent As String)
        Return "<a href='javascript:void(0)' class='" & conBtnEasyUIClass & "' data-options=""iconCls:'icon-" & strIcon & "',plain:true"" onclick='G_EditGrid=" & m_strEditGridJSID & ";" & m_strEditGridJSID & "." & strEvent & "'>" & strCaption & "</a>" & vbCrLf
    End Function

#Region " IPostBackDataHandler "
    ''' <summary>
    ''' After the base call, the dirty-data XML that the client left in the hidden field is copied
    ''' into Xml, where ChangeData can read it.
    ''' </summary>
    Public Shadows Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        MyBase.LoadPostData(postDataKey, postCollection)
        m_strXml = m_ctlHidden.Value
    End Function
#End Region
End Class
End Namespace
