' Renders an ASP.NET lookup input: a text box showing a code, its name, or both, plus hidden
' fields for the code and a Base64-encoded extra SQL string, and in query mode a drop-down of
' comparison operators. OnInit builds the child controls. OnPreRender fills them from the stored
' number through a name lookup on the shared service object. Render writes the surrounding markup
' and the client-script hooks, and LoadPostData reads the posted text, hidden number and operator
' back into fields. Every step shares the service in G_oSvc and the current number in m_strMainNo.
' IsQuery must be set before OnInit, because the drop-down is only created if it is true then.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Collections.Specialized
Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex
Imports WelraVio.modCtlCommon
Imports System.Drawing

Namespace CustomControls
''' <summary>
''' As a naming container, the child IDs ctlMain, ctlSQL, ctlNo and ctlcboCondition are prefixed
''' with this control's UniqueID. Several instances can therefore sit on one page without clashing.
''' </summary>
Public Class CtlMT
    Inherits System.Web.UI.WebControls.WebControl
    Implements System.Web.UI.INamingContainer, System.Web.UI.IPostBackDataHandler

    ''' <summary>
    ''' In query mode, a text box holding this word in any letter case makes the posted value this
    ''' literal instead of a looked-up number.
    ''' </summary>
    Private Const conQryNull As String = "NULL"
    Private G_oSvc As SysServer = Nothing
    Private m_ctlcboCondition As DropDownList
    Private m_ctltxtMT As TextBox
    Private m_ctlAttSQL As HtmlControls.HtmlInputHidden ''20140630加
    ''' <summary>
    ''' Hidden field for the number. OnPreRender writes it only when ShowType is 1, and LoadPostData
    ''' reads it first for name controls.
    ''' </summary>
    Private m_ctlNo As HtmlControls.HtmlInputHidden '编号

    ''' <summary>
    ''' Any value other than 1 is treated as a name control: the text box holds display text, and
    ''' the number comes from the hidden field or is parsed from the text.
    ''' </summary>
    Private m_lCtlType As Integer = 0 '1:编号，0：名称
    Private m_lCapAlign As Integer = 0 ''0:左对齐，1:右对齐，2:居中
    Private m_bQry As Boolean = False
    Private m_bStyle As Boolean = False ''Not Add 20091016
    Private m_lQryOperator As Integer = 0
    Private m_lCaptionIndex As Integer = -1
    Private m_strCaption As String = ""
    Private m_strTag As String = ""
    Private m_bLocked As Boolean = False
    Private m_strAttEvents As String = ""
    Private m_bChkChange As Boolean = False 'Add 20070928 for data changed
    Private m_bEditGrid As Boolean = False
    Private m_strColorCtrl As String = ""
    Private m_lShowType As Integer = 0 '0:编号/名称，1:编号
    Private m_bInfo As Boolean = False '是否是提示
    Private m_strGridMove As String = "" ''Add 20101129
    Private m_lGridRow As Integer = -1 ''Add 20070820

    ''20170315 名称多语处理
    Private m_strMainNo As String = ""
    ''' <summary>
    ''' These three fields are passed to the service's exact search and then read by ShowMTToCtl to
    ''' build the display text. ClearMT empties them.
    ''' </summary>
    Private m_strMainName As String = "" '名称
    Private m_strRemerCode As String = "" '助记符
    Private m_strSubName As String = "" '多语名称

    ''' <summary>
    ''' Stored as given, then has "&amp;amp;" turned back into "&amp;" and is Base64-encoded into
    ''' the hidden ctlSQL field at pre-render.
    ''' </summary>
    Private m_strAttSQL As String = ""
    ''' <summary>
    ''' Passed to the lookup and to the client scripts. Types 7, 53 and 8 also show the remark code
    ''' in the display text.
    ''' </summary>
    Private m_lMTType As Integer = 0
    Private m_strSelPara As String = ""
    Sub New()
        MyBase.New()
    End Sub
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)
        ' Every later step uses G_oSvc, so members that touch it (Value, pre-render, Render, post
        ' data) depend on this call having run first.
        G_GetPageSvc(Me.Page, G_oSvc)
        ' The drop-down only exists when IsQuery was already true here. Render and LoadPostData
        ' use it whenever IsQuery is true, so turning IsQuery on after init leaves them with no
        ' drop-down.
        If m_bQry = True Then
            m_ctlcboCondition = New DropDownList
            m_ctlcboCondition.ID = "ctlcboCondition"
            ' A tab index of -1 keeps the operator list out of keyboard tab order, so Tab moves
            ' straight to the text box.
            m_ctlcboCondition.TabIndex = -1
            InitQryCbo(G_oSvc, 1, m_ctlcboCondition)
            Me.Controls.Add(m_ctlcboCondition)
        End If

        ' Children are rebuilt on every request with fixed IDs, so their posted values map back to
        ' them before LoadPostData reads them.
        m_ctltxtMT = New TextBox
        m_ctltxtMT.ID = "ctlMain"
        Me.Controls.Add(m_ctltxtMT)

        m_ctlAttSQL = New HtmlControls.HtmlInputHidden
        m_ctlAttSQL.ID = "ctlSQL"
        Me.Controls.Add(m_ctlAttSQL)

        m_ctlNo = New HtmlControls.HtmlInputHidden
        m_ctlNo.ID = "ctlNo"
        Me.Controls.Add(m_ctlNo)

    End Sub
    '*******************************************************************
    'Function Name:CapAlign
    'Purpose      :标题对齐方式 0:左对齐，1:右对齐，2:居中
    '*******************************************************************
    Public Property CapAlign() As Integer
        Get
            Return m_lCapAlign
        End Get
        Set(value As Integer)
            If m_lCapAlign <> value Then
                m_lCapAlign = value
            End If
        End Set
    End Property
    '*******************************************************************
    'Function Name:AttEvents As String
    'Purpose      :控件事件
    '20090930
    '*******************************************************************
    Public Property AttEvents() As String
        Get
            Return Me.m_strAttEvents
        End Get
        Set(ByVal value As String)
            Me.m_strAttEvents = value
        End Set
    End Property
    '*******************************************************************
    'Function Name:Caption As String
    'Purpose      :控件标题
    '*******************************************************************
    Public Property Caption() As String
        Get
            Return m_strCaption
        End Get
        Set(ByVal value As String)
            m_strCaption = value
        End Set
    End Property
    '*******************************************************************
    'Function Name:Tag As String
    'Purpose      :备注 20090930
    '*******************************************************************
    Public Property Tag() As String
        Get
            Return Me.m_strTag
        End Get
        Set(ByVal value As String)
            Me.m_strTag = value
        End Set
    End Property
    '*******************************************************************
    'Function Name:CaptionIndex As Integer
    'Purpose      :默认标题索引
    '*******************************************************************
    Public Property CaptionIndex() As Integer
        Get
            Return m_lCaptionIndex
        End Get
        Set(ByVal value As Integer)
            If m_lCaptionIndex <> value Then
                m_lCaptionIndex = value
            End If
        End Set
    End Property
    '*******************************************************************
    'Function Name:Locked
    'Purpose      :锁定控件
    '*******************************************************************
    Public Property Locked() As Boolean
        Get
            Return m_bLocked
        End Get
        Set(ByVal value As Boolean)
            m_bLocked = value
        End Set
    End Property
    '*******************************************************************
    'Function Name:IsQuery
    'Purpose      :是否查询控件
    '*******************************************************************
    Public Property IsQuery() As Boolean
        Get
            Return m_bQry
        End Get
        Set(ByVal value As Boolean)
            m_bQry = value
        End Set
    End Property
    '*******************************************************************
    'Function Name:IsInfo
    'Purpose      :是否是提示
    '*******************************************************************
    Public Property IsInfo() As Boolean 'Add 2008
        Get
            Return m_bInfo
        End Get
        Set(ByVal value As Boolean)
            m_bInfo = value
        End Set
    End Property
    '*******************************************************************
    'Function Name:IsChkChange
    'Purpose      :数据异动
    '*******************************************************************
    Public Property IsChkChange() As Boolean 'Add 20070928
        Get
            Return m_bChkChange
        End Get
        Set(ByVal value As Boolean)
            m_bChkChange = value
        End Set
    End Property

    Public Property IsEditGrid() As Boolean
        Get
            Return m_bEditGrid
        End Get
        Set(ByVal value As Boolean)
            m_bEditGrid = value
        End Set
    End Property

    Public Property EditGridMove() As String 'Add 20101129
        Get
            Return m_strGridMove
        End Get
        Set(ByVal value As String)
            m_strGridMove = value
        End Set
    End Property

    Public Property EditGridRow() As Integer 'Add 20070820
        Get
            Return m_lGridRow
        End Get
        Set(ByVal value As Integer)
            m_lGridRow = value
        End Set
    End Property

    Public Property QryOperator() As Integer '操作符
        Get
            Return m_lQryOperator
        End Get
        Set(ByVal value As Integer)
            m_lQryOperator = value
        End Set
    End Property

    Public Property ColorCtrl() As String
        Get
            Return m_strColorCtrl
        End Get
        Set(ByVal value As String)
            m_strColorCtrl = value
        End Set
    End Property

    Public Property Value() As String
        Get

            ''启用事务时，更新数据前调用Parse函数
            If G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10300)) > 0 Then
                If Not (G_oSvc.Safe_ChkParaSQL(m_strMainNo)) Then
                    Page.Response.Redirect("../sysform/SysShowMsg.aspx?MSGID=6000337")
                End If
            End If
            Return m_strMainNo
        End Get
        Set(ByVal Value As String)
            ' Input is trimmed and upper-cased, e.g. " a01 " becomes "A01". LoadPostData writes
            ' m_strMainNo directly and does not go through this setter.
            m_strMainNo = UCase(Trim(Value))

        End Set
    End Property

    Public Property AttSQL() As String 'Add 20180628
        Get
            Return m_strAttSQL
        End Get
        Set(ByVal Value As String)
            m_strAttSQL = Value
        End Set
    End Property

    Public Property SelPara() As String
        Get
            Return m_strSelPara
        End Get
        Set(ByVal Value As String)
            m_strSelPara = Value
        End Set
    End Property

    Public Property MTType() As Integer
        Get
            Return m_lMTType
        End Get
        Set(ByVal Value As Integer)
            m_lMTType = Value
        End Set
    End Property

    '*******************************************************************
    'Function Name:ControlType
    'Purpose      :控件类型/1：编号，0：名称
    '*******************************************************************
    Public Property ControlType() As Integer
        Get
            Return m_lCtlType
        End Get
        Set(ByVal Value As Integer)
            m_lCtlType = Value
        End Set
    End Property
    Public Property ShowType() As Integer
        Get
            Return m_lShowType
        End Get
        Set(ByVal Value As Integer)
            m_lShowType = Value
        End Set
    End Property

    Public Property IsStyle() As Boolean
        Get
            Return m_bStyle
        End Get
        Set(ByVal Value As Boolean)
            m_bStyle = Value
        End Set
    End Property

    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        MyBase.OnPreRender(e)
        'RegisterPostBack of Page must call to Process POST Data Method
        Page.RegisterRequiresPostBack(Me)
        ' PrcAttSQL also rewrites m_strAttSQL in place with "&amp;" decoded. Calling it again on
        ' the result therefore gives the same encoding.
        m_ctlAttSQL.Value = PrcAttSQL(m_strAttSQL)
        ' The text box is refilled from the stored number on every request, so typed text that was
        ' not resolved into a number is replaced.
        m_ctltxtMT.Text = ShowMTToCtl(m_strMainNo)
        ' For other show types the hidden number is left as it is.
        If m_lShowType = 1 Then
            m_ctlNo.Value = Me.m_strMainNo
        End If
    End Sub
    ''**********************************************************
    ''Name:ShowMTToCtl
    ''Purpose:Do String Format 
    ''Date:20080815
    ''**********************************************************

    Private Function ShowMTToCtl(ByVal strNo As String) As String
        Dim strData As String = ""

        ' An empty number gives empty text and skips the lookup entirely.
        If Len(strNo) = 0 Then
            strData = ""
            Return strData
        End If

        ' A number control (type 1) shows the number unchanged. Every other type looks up the
        ' names first and formats them below.
        Select Case m_lCtlType
            Case 1
                ''编号控件
                strData = strNo
            Case Else
                ' Called with m_strMainNo itself, so the lookup runs for the current number on
                ' each pre-render.
                GetMTContents(strNo)

            If Len(m_strMainNo) > 0 Then
                If m_lShowType = 0 Then
                    ' Parameter 100 equal to 0 selects the main name, and any other value selects
                    ' the sub name. For example, number "A01", remark "P", name "Plant" and type 7
                    ' give "A01/(P)Plant", while type 3 gives "A01/Plant".
                    If G_oSvc.LG_GetParaInt(100) = 0 Then
                        If m_lMTType = 7 Or m_lMTType = 53 Or m_lMTType = 8 Then 'EE_OrgCode['EE_OrgUserMT ,EE_OrgUserWorkShiftMT,EE_OrgShiftMT]
                            strData = m_strMainNo & "/" & "(" & m_strRemerCode & ")" & m_strMainName
                        Else
                            strData = m_strMainNo & "/" & m_strMainName
                        End If
                    Else
                        If m_lMTType = 7 Or m_lMTType = 53 Or m_lMTType = 8 Then 'EE_OrgCode['EE_OrgUserMT ,EE_OrgUserWorkShiftMT,EE_OrgShiftMT]
                            strData = m_strMainNo & "/" & "(" & m_strRemerCode & ")" & m_strSubName
                        Else
                            strData = m_strMainNo & "/" & m_strSubName
                        End If
                    End If
                Else
                    ' With a non-zero show type only the name is shown, since the number itself
                    ' travels in the hidden field.
                    If G_oSvc.LG_GetParaInt(100) = 0 Then
                        strData = m_strMainName
                    Else
                        strData = m_strSubName
                    End If
                End If
            End If
        End Select
        Return strData
    End Function
    Private Sub GetMTContents(ByVal strNo As String)
        If Len(strNo) = 0 Then
            ClearMT()
            Return
        End If
        ''20150209
        If strNo <> m_strMainNo And Len(m_strMainName) > 0 Then
            ' When asked for a number other than the current one while a name is already loaded,
            ' the lookup is skipped, so the stored names keep belonging to m_strMainNo.
            Exit Sub
        End If
        ''
        G_oSvc.MT_ExactSearch(m_lMTType, strNo, m_strRemerCode, m_strMainName, m_strSubName)  '多语言处理!!!
    End Sub
    '******************************************************************************
    'Purpose:Clear Ctl's Data
    '******************************************************************************
    Private Sub ClearMT()
        ' Resets the number too, so a later ShowMTToCtl returns empty text.
        m_strMainNo = ""
        m_strMainName = ""
        m_strRemerCode = ""
        m_strSubName = ""
    End Sub
    Private Function PrcAttSQL(ByVal strAttachSQL As String) As String
        ' Example: "a=1&amp;b=2" becomes "a=1&b=2" before encoding, so the hidden field carries
        ' the raw ampersand form.
        m_strAttSQL = m_strAttSQL.Replace("&amp;", "&")
        PrcAttSQL = G_oSvc.SB_Base64Encode(m_strAttSQL)
    End Function
    '******************************************************************************
    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements System.Web.UI.IPostBackDataHandler.LoadPostData
        ' In query mode, the text "NULL" (any case) bypasses the lookup. Otherwise a number
        ' control takes the text as the number, and a name control uses the hidden number.
        If Not (m_bQry And UCase(m_ctltxtMT.Text) = conQryNull) Then
            Select Case m_lCtlType
                Case 1
                    m_strMainNo = m_ctltxtMT.Text
                Case Else
                    m_strMainNo = m_ctlNo.Value
                    If m_strMainNo.Length = 0 Then
                        ' When the hidden number is empty, the number is derived from the typed
                        ' display text by the service, e.g. from "A01/Plant".
                        m_strMainNo = G_oSvc.SB_GetNo(m_ctltxtMT.Text)
                    End If
            End Select
        Else
            m_strMainNo = conQryNull
        End If
        ''20110209 
        m_lQryOperator = 0
        If m_bQry Then
            If m_ctlcboCondition.SelectedIndex > 0 Then m_lQryOperator = Convert.ToInt32(m_ctlcboCondition.Items(m_ctlcboCondition.SelectedIndex).Value)
        End If

        ' Returning False means the page never calls RaisePostDataChangedEvent, so this control
        ' raises no change event.
        Return False
    End Function


    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' The caption is resolved through SubMakeCaption on every render, using CaptionIndex with
        ' the current caption. The result overwrites m_strCaption.
        Me.m_strCaption = SubMakeCaption(G_oSvc, Me.m_strCaption, Me.m_lCaptionIndex)
        Dim strwidth As String = ""
        Dim str_style_width As String = ""
        Dim str_style_locked As String = ""
        If m_bQry = False Then
            ' In input mode the outer div takes the full control width, e.g. Width 300 gives
            ' 300px. Query mode leaves width to the CSS class.
            strwidth = "style='width: " & Me.Width.Value & "px'"
        End If
        If m_bQry = False Then
            writer.Write("<div id='" & Me.ID & "' class='MyCtlCBaseInput' " & strwidth & ">")
        Else
            writer.Write("<div id='" & Me.ID & "' class='MyCtlCBaseQry'>")
        End If
        Dim str_style_caption As String = ""
        ' 0 adds no style, 2 centres, and any other non-zero value right-aligns the caption.
        If m_lCapAlign <> 0 Then
            If m_lCapAlign = 2 Then
                str_style_caption = "style='text-align:center'"
            Else
                str_style_caption = "style='text-align:right'"
            End If
        End If
        Dim sCapDesc As String
        ' Grid-editing mode omits the caption block entirely and uses nearly the full width for
        ' the input.
        If m_bEditGrid = False Then
            sCapDesc = G_oSvc.DB_GetFieldCapDesc(m_lCaptionIndex)
            writer.Write("<div class='MyCtlCCapFrame' " & str_style_caption & ">")
            ' The field description for the caption index becomes a hover tooltip, and only when
            ' it is non-empty.
            If sCapDesc.Length > 0 Then writer.Write("<a title=""" & sCapDesc & """>")
            ' The caption turns red when the page's input-check helper reports this control's ID.
            If G_GetPageInputChk(Me.Page, Me.ID) Then
                writer.Write("<span class='MyCtlCCapText' style='color:red'>" & m_strCaption & "</span>")
            Else
                writer.Write("<span class='MyCtlCCapText'>" & m_strCaption & "</span>")
            End If
            If sCapDesc.Length > 0 Then writer.Write("</a>")
            writer.Write("</div>")
        End If
        ' Width 300 gives a frame of 298px in grid mode and 226px in input mode. Query mode gets
        ' no inline width.
        If m_bEditGrid Then
            str_style_width = " style='width:" & Me.Width.Value - 2 & "px;position:relative;'"
        Else
            If m_bQry = False Then
                str_style_width = " style='width:" & Me.Width.Value - 74 & "px;position:relative;'"
            End If
        End If
        ' When locked, the frame's style is replaced by one with the same width rule plus a grey
        ' background. In query mode, where there is no width style, only the background is set.
        If m_bLocked Then
            If str_style_width.Length = 0 Then
                str_style_locked = " style='background:#F3F3F3;'"
            Else
                str_style_locked = " style='width:" & Me.Width.Value - 74 & "px;background:#F3F3F3;'"
                If m_bEditGrid Then
                    str_style_locked = " style='width:" & Me.Width.Value - 2 & "px;background:#F3F3F3;'"
                End If
            End If
        Else
            str_style_locked = str_style_width
        End If
        If m_bQry = False Then
            writer.Write("<div class='MyCtlCMTFrame'" & str_style_locked & ">")
        Else
            writer.Write("<div id='" & Me.ID & "' class='MyCtlCMTFrameQry'>")
        End If
        If m_bQry Then
            writer.Write("<span class='MyCtlCQryFrame'>")
            ' Re-selects the operator read back at postback, so the user's choice survives the
            ' round trip.
            SetCboValue(m_ctlcboCondition, m_lQryOperator)
            m_ctlcboCondition.CssClass = "MyCtlCQry"
            m_ctlcboCondition.RenderControl(writer)
            writer.Write("</span>")
        End If

        ' Both hidden fields are written inside the frame, so the client scripts find them next to
        ' the text box under the same naming prefix.
        m_ctlAttSQL.RenderControl(writer)
        m_ctlNo.RenderControl(writer)

        ' The text box is narrower than the frame to leave room for the icon: width 300 gives
        ' 271px in grid mode and 199px in input mode.
        If m_bEditGrid Then
            m_ctltxtMT.Width = Width.Value - 29
        Else
            If m_bQry = False Then
                m_ctltxtMT.Width = Width.Value - 101
            End If
        End If

        writer.Write("<span class='MyCtlCTextFrame'" & str_style_width & ">")
        If Me.m_strColorCtrl.Length > 0 Then
            ' ColorCtrl is a color name or "#" value. A locked control overrides it with grey
            ' further down.
            m_ctltxtMT.BackColor = Color.FromName(m_strColorCtrl)
        End If
        If Not m_bLocked And Len(m_strAttEvents) > 0 Then
            Dim strItem As String
            Dim lIndex As Integer
            Dim k As Integer
            ''20090929  解析控件事件
            lIndex = G_oSvc.SB_SeperateGetCount(m_strAttEvents, ";")

            For k = 1 To lIndex
                strItem = G_oSvc.SB_SeperateGetItem(m_strAttEvents, k, ";")
                m_ctltxtMT.Attributes.Add(G_oSvc.SB_SeperateGetItem(strItem, 1, "|"), G_oSvc.SB_SeperateGetItem(strItem, 2, "|"))
            Next
        End If
        If m_bQry = False Then
            m_ctltxtMT.CssClass = "MyCtlCInputMT"
        Else
            m_ctltxtMT.CssClass = "MyCtlCInputMTQry"
        End If
        Dim ScriptCall As String = "" ''20080429
        ' Locked controls become read-only with a grey background, and ScriptCall stays empty, so
        ' no picker script is attached.
        If m_bLocked Then
            m_ctltxtMT.Attributes.Item("Readonly") = "readonly"
            m_ctltxtMT.BackColor = Color.FromName("#F3F3F3")
        Else
            ' Builds the shared argument list (id, type, SelPara, control type, grid row, show
            ' type). The id has ":" replaced by "_", e.g. "grid:ctl1" becomes "grid_ctl1". SelPara
            ' is placed inside single quotes unescaped.
            ScriptCall = "('" & Replace(Me.UniqueID, ":", "_") & "'," & Convert.ToString(m_lMTType) & ",'" & Me.m_strSelPara & "'," & Me.m_lCtlType.ToString() & "," & Me.m_lGridRow.ToString() & "," & Me.m_lShowType.ToString() & ")" '20080810 'ShowType加到参数中
            m_ctltxtMT.Attributes.Add("onkeydown", "SelFromMTKey" & ScriptCall)
            m_ctltxtMT.Attributes.Add("onfocus", "OnNumFocus(this,2)")
            ' The double-click picker is attached only when GetAWErrorValue returns something
            ' other than 10. The key handler is attached regardless.
            If (GetAWErrorValue(G_oSvc) <> 10) Then
                m_ctltxtMT.Attributes.Add("ondblclick", "SelFromMT" & ScriptCall)
            End If
            ' When the number travels separately (show type not 0), leaving the box calls the
            ' client check with the same underscored id.
            If (m_lShowType <> 0) Then
                ''20080810
                m_ctltxtMT.Attributes.Add("onblur", "OnMTNoChk('" & Replace(Me.UniqueID, ":", "_") & "')")
            End If

        End If
        If m_bEditGrid Then
            ' In grid mode, key-up runs the caller-supplied EditGridMove script, and this happens
            ' even when locked.
            m_ctltxtMT.Attributes.Add("onkeyup", m_strGridMove)
        End If
        m_ctltxtMT.RenderControl(writer)

        Dim strExtOnclick As String = ""
        If m_bLocked = False Then
            ' The icon opens the same picker as double-click, but gets no click handler while
            ' locked.
            strExtOnclick = " onclick=""SelFromMT" & ScriptCall & """"
        End If
        ' Name controls show a search icon and number controls an arrow icon. Both have the same
        ' click behaviour.
        If m_lCtlType = 0 Then
            writer.Write("<i class='fa fa-search iconAll' aria-hidden='true'" & strExtOnclick & "></i>")
        Else
            writer.Write("<i class='fa fa-arrow-circle-left iconAll' aria-hidden='true'" & strExtOnclick & "></i>")
        End If

        writer.Write("</span>")

        ' The info icon and its message box use ids built from UniqueID with "_MsgFrame" and
        ' "_MsgText" suffixes. ShowMTMsg and HideMTMsg are given exactly those ids.
        If m_bInfo Then
            writer.Write("<i class='fa fa-commenting iconFunction modifyicon' aria-hidden='true' onmouseenter=""ShowMTMsg(7,'" + Me.UniqueID + "','" + Me.UniqueID + "_MsgFrame','" + Me.UniqueID + "_MsgText')"" onmouseleave=""HideMTMsg('" + Me.UniqueID + "_MsgFrame')"" style='position:absolute;right:27px;top:6px;color:#2186d6;font-size:15px;cursor:pointer;'></i>")
            writer.Write("<div id='" + Me.UniqueID + "_MsgFrame' class='modifynone'><div class='circle'><p class='circle3'></p><p class='circle2'></p><p class='circle1'></p></div><div id='" + Me.UniqueID + "_MsgText' class='modifycont'></div></div>")
        End If
        ' Closes the input frame and then the outer container opened at the start of Render.
        writer.Write("</div>")
        writer.Write("</div>")
    End Sub

    '*******************************************************************

    Public Sub RaisePostDataChangedEvent() Implements System.Web.UI.IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub


End Class
End Namespace
