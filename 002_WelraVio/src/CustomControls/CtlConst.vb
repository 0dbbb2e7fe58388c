' Renders a captioned drop-down of constant values, with an optional query-operator drop-down in
' front of it, as one ASP.NET web control that writes its own div and span markup around two child
' DropDownLists. OnInit takes the shared SysServer from the page and creates the children.
' InitCombox fills the item list from the server's constant table, or only selects among items
' added through AddItem when ConstType is 0 or less. On postback LoadPostData copies the chosen
' item and operator back into Value and QryOperator, and OnPreRender reapplies Value to the list
' before Render writes the caption, width styles, lock state and client event attributes.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports CalvoBex
Namespace CustomControls
Public Class CtlConst
    Inherits WebControl
    Implements IPostBackDataHandler
    Implements INamingContainer

    ''' <summary>
    ''' Service object taken from the page in OnInit; InitCombox, Render and LoadPostData's helpers
    ''' all call through it, so none of them may run before OnInit.
    ''' </summary>
    Private G_oSvc As SysServer = Nothing

    ''' <summary>
    ''' Operator list, created only when IsQuery is already true during OnInit; LoadPostData and
    ''' Render touch it only under the same flag, so IsQuery has to be set before Init (for example
    ''' in markup) and not switched on afterwards.
    ''' </summary>
    Private m_ctlcboCondition As DropDownList
    Private m_ctlcboConst As DropDownList
    ''' <summary>
    ''' Render compares this with the Windows Forms enum: Left gives no style, Center centres the
    ''' caption, and any other value right-aligns it. CapAlign exposes it as an Integer, so 0, 2 and
    ''' 1 mean left, centre and right.
    ''' </summary>
    Private m_lCapAlign As System.Windows.Forms.HorizontalAlignment = System.Windows.Forms.HorizontalAlignment.Left
    Private m_bQry As Boolean = False
    Private m_bStyle As Boolean = False
    ''' <summary>
    ''' Operator code read from the condition list on postback; 0 means no operator, and every
    ''' LoadPostData resets it to 0 before reading.
    ''' </summary>
    Private m_lQryOperator As Integer = 0
    '-------------------下面是常用属性-----------
    Private m_lCaptionIndex As Integer = -1         '//Caption对应的字段ID
    Private m_strCaption As String = ""         '//标题
    Private m_strTag As String = ""         '//附加内容
    Private m_bLocked As Boolean = False        '是否只读
    Private m_strAttEvents As String = ""        '//增加的各种事件 形式：事件1|函数1;事件2|函数2...
    Private m_bChkChange As Boolean = False      '输入内容是否是数字
    Private m_bEditGrid As Boolean = False     '是否可编辑Grid中，此时不显示标题信息
    Private m_strColorCtrl As String = ""     '待控制的背景颜色控件 对应的控件须为C方式
    Private m_strGridMove As String = ""     '控制Grid其他设计按键为可用
    '------------------------------------------------

    '-------------------下面是私有的一般属性-----------
    Private m_bMustSel As Integer = -1            '//是否必须选择
    Private m_lConstType As Integer = 1          '常量类型 0每日状态分析 1系统常量 2为SQL SERVER 存储过程 3为Param加载
    ''' <summary>
    ''' Selected constant value; -1 matches the blank item InitCombox adds when selection is
    ''' optional, and LoadPostData overwrites it on every postback.
    ''' </summary>
    Private m_lValue As Integer = -1
    Private m_bDefValue As Boolean = False        '是否默认选中m_lValue对应的值
    '------------------------------------------------

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        ' Must come first, because every later step uses G_oSvc.
        modSysCommon.G_GetPageSvc(Page, G_oSvc)
        If m_bQry Then
            m_ctlcboCondition = New DropDownList
            m_ctlcboCondition.ID = "ctlcboCondition"
            m_ctlcboCondition.TabIndex = -1
            Controls.Add(m_ctlcboCondition)
            modCtlCommon.InitQryCbo(G_oSvc, 0, m_ctlcboCondition)
        End If

        m_ctlcboConst = New DropDownList
        m_ctlcboConst.ID = "ctlMain"
        ' Both children are added during Init, so they have stable IDs under this naming container
        ' and their posted values are loaded.
        Controls.Add(m_ctlcboConst)
        ' On postback the list is filled here, before post data is loaded, so the posted item
        ' value can find its matching item; on a first request filling waits until OnPreRender.
        If Page.IsPostBack Then
            InitCombox()
        End If
    End Sub

    Property AttEvents() As String
        Get
            Return m_strAttEvents
        End Get
        Set(ByVal Value As String)
            m_strAttEvents = Value
        End Set
    End Property

    Property Caption() As String
        Get
            Return m_strCaption
        End Get
        Set(ByVal Value As String)
            m_strCaption = Value
        End Set
    End Property

    Property Tag() As String
        Get
            Return m_strTag
        End Get
        Set(ByVal Value As String)
            m_strTag = Value
        End Set
    End Property

    Property CaptionIndex() As Integer
        Get
            Return m_lCaptionIndex
        End Get
        Set(ByVal Value As Integer)
            If m_lCaptionIndex <> Value Then
                m_lCaptionIndex = Value
            End If
        End Set
    End Property

    Property CapAlign() As Integer
        Get
            Return m_lCapAlign
        End Get
        Set(ByVal Value As Integer)
            If m_lCapAlign <> Value Then
                m_lCapAlign = Value
            End If
        End Set
    End Property

    Property Locked() As Boolean
        Get
            Return m_bLocked
        End Get
        Set(ByVal Value As Boolean)
            m_bLocked = Value
        End Set
    End Property

    Property IsQuery() As Boolean
        Get
            Return m_bQry
        End Get
        Set(ByVal Value As Boolean)
            m_bQry = Value
        End Set
    End Property

    Property IsChkChange() As Boolean
        Get
            Return m_bChkChange
        End Get
        Set(ByVal Value As Boolean)
            m_bChkChange = Value
        End Set
    End Property

    Property IsEditGrid() As Boolean
        Get
            Return m_bEditGrid
        End Get
        Set(ByVal Value As Boolean)
            m_bEditGrid = Value
        End Set
    End Property

    Property EditGridMove() As String
        Get
            Return m_strGridMove
        End Get
        Set(ByVal Value As String)
            m_strGridMove = Value
        End Set
    End Property

    Property QryOperator() As Integer
        Get
            Return m_lQryOperator
        End Get
        Set(ByVal Value As Integer)
            m_lQryOperator = Value
        End Set
    End Property

    Property ColorCtrl() As String
        Get
            Return m_strColorCtrl
        End Get
        Set(ByVal Value As String)
            m_strColorCtrl = Value
        End Set
    End Property

    Property Value() As Integer
        Get
            Return m_lValue
        End Get
        Set(ByVal Value As Integer)
            m_lValue = Value
        End Set
    End Property

    Property ConstType() As Integer
        Get
            Return m_lConstType
        End Get
        Set(ByVal Value As Integer)
            m_lConstType = Value
        End Set
    End Property

    Property IsMustSel() As Boolean
        Get
            Return m_bMustSel
        End Get
        Set(ByVal Value As Boolean)
            m_bMustSel = Value
        End Set
    End Property

    Property IsDefValue() As Boolean
        Get
            Return m_bDefValue
        End Get
        Set(ByVal Value As Boolean)
            m_bDefValue = Value
        End Set
    End Property

    Public Property IsStyle() As Boolean
        Get
            Return m_bStyle
        End Get
        Set(ByVal value As Boolean)
            m_bStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Appends one item whose caption is shown and whose value is lValue. It is meant for ConstType
    ''' 0 or less, where InitCombox never fetches items and only selects among the existing ones.
    ''' </summary>
    Public Function AddItem(ByVal lValue As Integer, ByVal strCaption As String) As Boolean
        m_ctlcboConst.Items.Add(strCaption)
        m_ctlcboConst.Items(m_ctlcboConst.Items.Count - 1).Value = CStr(lValue)
    End Function
    '重载渲染函数 s_Dis
    '输出格式：
    '<div id=?
    '     class='MyCtlCBaseInput' style='width: xxxpx'>
    '     <div class='MyCtlCCapFrame' style='text-align:right'>
    '         <span class='MyCtlCCapText' style='color:red'>标题</span>
    '     </div>
    '     <div class='MyCtlCInputFrame' style='width:xxx;background:#F3F3F3;'>
    '         <span class='MyCtlCTextFrame'>
    '             <select id=?  class='MyCtlCInputText' style='width；44px' Readonly='readonly' onblur='OnMustChk(this,1)' onchange='OnMustChk(this,0)'>
    '             </select>
    '         </span>
    '         <span class='MyCtlCQryFrame'>
    '             <select id=? class='MyCtlCQry'  Readonly='readonly'>
    '             </select>
    '         </span>
    '     </div>
    ' </div>
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        ' Registers for LoadPostData on the next postback, because the outer div is not a form
        ' field and would otherwise never be matched to posted data.
        Page.RegisterRequiresPostBack(Me)
        ' The list has to be filled before SetCboValue below, which applies m_lValue to whatever
        ' items exist at that point.
        InitCombox()
        modCtlCommon.SetCboValue(m_ctlcboConst, m_lValue)
    End Sub
    Private Sub InitCombox()
        If m_lConstType > 0 Then
            ' A list that is already filled, as after OnInit on postback, is kept, so items are
            ' fetched at most once per request.
            If m_ctlcboConst.Items.Count > 0 Then Exit Sub
            ' The result is a comma-separated list of constant values, for example 1,2,3, and each
            ' value is turned into display text by DB_ConstConvert below.
            Dim strResult As String = G_oSvc.DB_ConstGetAll(True, m_lConstType)

            Dim i As Integer
            Dim lCount As Integer
            Dim strValue As String

            m_ctlcboConst.Items.Clear()

            ' When selection is optional, a blank first item with value -1 lets the user clear the
            ' choice; with IsMustSel true no blank item is offered.
            If m_bMustSel = False Then
                m_ctlcboConst.Items.Add("")
                m_ctlcboConst.Items(m_ctlcboConst.Items.Count - 1).Value = "-1"
            End If

            lCount = G_oSvc.SB_SeperateGetCount(strResult, ",")
            ' Separated items are counted from 1, so the loop runs from 1 through lCount.
            For i = 1 To lCount
                strValue = G_oSvc.SB_SeperateGetItem(strResult, i, ",")
                m_ctlcboConst.Items.Add(G_oSvc.DB_ConstConvert(True, m_lConstType, Convert.ToInt32(strValue)))
                m_ctlcboConst.Items(m_ctlcboConst.Items.Count - 1).Value = strValue

                ' Without IsDefValue only positive values are preselected; with it any exact match
                ' is. For example, with Value 0 and list 0,1,2, item 0 is selected only when
                ' IsDefValue is true.
                If m_bDefValue = False Then
                    If m_lValue > 0 And strValue = Convert.ToString(m_lValue) Then
                        m_ctlcboConst.Items(m_ctlcboConst.Items.Count - 1).Selected = True
                    End If
                Else    '若已经选中m_lValue对应的值
                    If strValue = Convert.ToString(m_lValue) Then
                        m_ctlcboConst.Items(m_ctlcboConst.Items.Count - 1).Selected = True
                    End If
                End If
            Next
        Else
            ' For a caller-built list, the first item whose value equals m_lValue is selected.
            For i As Integer = 0 To m_ctlcboConst.Items.Count - 1
                If m_lValue = m_ctlcboConst.Items(i).Value Then
                    m_ctlcboConst.Items(i).Selected = True
                    Exit For
                End If
            Next
        End If
    End Sub

    Public Overloads Function LoadPostData(ByVal postDataKey As String, _
       ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        ' Reads the child list's posted selection into Value; the child has had its own posted
        ' data loaded by this point.
        m_lValue = modCtlCommon.GetCboValue(m_ctlcboConst)
        m_lQryOperator = 0
        If m_bQry Then
            ' Index 0 leaves the operator at 0, so the first item of the condition list never
            ' counts as a chosen operator.
            If m_ctlcboCondition.SelectedIndex > 0 Then
                m_lQryOperator = Convert.ToInt32(m_ctlcboCondition.Items(m_ctlcboCondition.SelectedIndex).Value)
            End If
        End If

    End Function

    ''' <summary>
    ''' Empty, so this control raises no change event.
    ''' </summary>
    Public Sub RaisePostDataChangedEvent() Implements System.Web.UI.IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        ' On each render the caption field is replaced with the text that SubMakeCaption builds
        ' from it and from CaptionIndex.
        m_strCaption = modCtlCommon.SubMakeCaption(G_oSvc, m_strCaption, m_lCaptionIndex)

        '----------基本控件格式-----------------------
        Dim strWidth As String
        ' Query mode writes no width on the outer div.
        If m_bQry = False Then
            strWidth = "style='width: " & Width.Value & "px'"
        Else
            strWidth = ""
        End If
        If m_bQry = False Then
            writer.Write("<div id='" & Me.ID & "' class='MyCtlCBaseInput' " & strWidth & ">")
        Else
            writer.Write("<div id='" & Me.ID & "' class='MyCtlCBaseQry'>")
        End If

        '----------标题格式-----------------------
        Dim strCapStyle As String = ""
        If m_lCapAlign <> System.Windows.Forms.HorizontalAlignment.Left Then
            If m_lCapAlign = System.Windows.Forms.HorizontalAlignment.Center Then
                strCapStyle = "style='text-align:center'"
            Else
                strCapStyle = "style='text-align:right'"
            End If
        End If

        ' Inside an editable grid no caption block is written at all.
        If m_bEditGrid = False Then
            Dim strCapDesc As String = G_oSvc.DB_GetFieldCapDesc(m_lCaptionIndex)
            writer.Write("<div class='MyCtlCCapFrame' " & strCapStyle & ">")
            ' A non-empty field description wraps the caption in a link whose title shows the
            ' description as a tooltip.
            If strCapDesc.Length > 0 Then
                writer.Write("<a title=""" & strCapDesc & """>")
            End If

            ' Captions of inputs that the page flags through G_GetPageInputChk are drawn in red.
            If modSysCommon.G_GetPageInputChk(Page, Me.ID) Then
                writer.Write("<span class='MyCtlCCapText' style='color:red'>" & m_strCaption & "</span>")
            Else
                writer.Write("<span class='MyCtlCCapText'>" & m_strCaption & "</span>")
            End If
            If strCapDesc.Length > 0 Then
                writer.Write("</a>")
            End If
            writer.Write("</div>")
        End If

        '----------输入块格式-----------------------
        Dim strBlockStyle As String = ""
        ' Example with Width 200: the input frame is 198px inside a grid and 126px otherwise,
        ' leaving 74px beside it; in query mode no width is set.
        If m_bEditGrid Then
            strBlockStyle = " style='width:" & Width.Value - 2 & "px;'"
        Else
            If m_bQry = False Then
                strBlockStyle = " style='width:" & Width.Value - 74 & "px;'"
            End If
        End If

        writer.Write("<div class='MyCtlCInputFrame'" & strBlockStyle & ">")

        '----------是否有条件选择-----------------------
        If m_bQry Then
            writer.Write("<span class='MyCtlCQryFrame'>")

            ' The stored operator is reselected before rendering, so it stays the same across
            ' postbacks.
            modCtlCommon.SetCboValue(m_ctlcboCondition, m_lQryOperator)
            m_ctlcboCondition.CssClass = "MyCtlCQry"
            m_ctlcboCondition.RenderControl(writer)
            writer.Write("</span>")
        End If

        '----------文字块格式-----------------------
        If m_bEditGrid Then
            m_ctlcboConst.Width = CInt(Me.Width.Value - 2)
        Else
            ' The drop-down gets the same width as its frame; in query mode it keeps its own
            ' width.
            If Not m_bQry Then m_ctlcboConst.Width = CInt(Me.Width.Value - 74)
        End If
        writer.Write("<span class='MyCtlCTextFrame'" & strBlockStyle & ">")

        '----------增加背景色-----------------------
        If m_bLocked Then
            ' Locked lists get an extra hidden_combox div ahead of the select.
            writer.Write("<div class='hidden_combox'></div>")
        End If

        If m_strColorCtrl.Length > 0 Then
            ' ColorCtrl is read as a color name; a locked control overwrites it with gray further
            ' down.
            m_ctlcboConst.BackColor = System.Drawing.Color.FromName(m_strColorCtrl)
        End If

        '----------增加事件-----------------------
        Dim bEditGrid As Boolean = False
        ' Locked controls receive no AttEvents. The string holds event|handler pairs joined by
        ' ';'.
        If m_bLocked = False And Len(m_strAttEvents) > 0 Then       '说明通过调用自身设定attEvent，但是由于更新、修改的需要，需在EditGrid时增加EditGridMove
            Dim i, lCount As Integer
            Dim strResult As String
            lCount = G_oSvc.SB_SeperateGetCount(m_strAttEvents, ";")
            For i = 1 To lCount
                strResult = G_oSvc.SB_SeperateGetItem(m_strAttEvents, i, ";")
                ' Example: AttEvents onchange|A();onkeyup|B() with EditGridMove M() inside a grid
                ' gives onchange=A() and onkeyup=B();M(); and records that onkeyup is already set.
                If m_bEditGrid And G_oSvc.SB_SeperateGetItem(strResult, 1, "|") = "onkeyup" Then
                    m_ctlcboConst.Attributes.Add(G_oSvc.SB_SeperateGetItem(strResult, 1, "|"), G_oSvc.SB_SeperateGetItem(strResult, 2, "|") & ";" & m_strGridMove & ";")
                    bEditGrid = True
                Else
                    m_ctlcboConst.Attributes.Add(G_oSvc.SB_SeperateGetItem(strResult, 1, "|"), G_oSvc.SB_SeperateGetItem(strResult, 2, "|"))
                End If
            Next
        End If

        m_ctlcboConst.CssClass = "MyCtlCInputConst"
        If m_bLocked Then
            ' Locking removes both the wrapper and the select from the tab order, and marks the
            ' select readonly with a gray background.
            TabIndex = -1
            m_ctlcboConst.TabIndex = -1
            m_ctlcboConst.Attributes("Readonly") = "readonly"
            m_ctlcboConst.BackColor = System.Drawing.Color.FromName("#F3F3F3")
        End If

        ' In a grid where AttEvents set no onkeyup, the grid move script alone becomes onkeyup.
        ' This also runs for locked controls, because bEditGrid is only set in the unlocked loop.
        If m_bEditGrid And bEditGrid = False Then
            m_ctlcboConst.Attributes.Add("onkeyup", m_strGridMove)
        End If

        ' The child is rendered by hand inside the custom markup, and Render never calls the base
        ' implementation.
        m_ctlcboConst.RenderControl(writer)
        '-----------------------------------------
        writer.Write("</span>")
        writer.Write("</div>")

        '-------------------------------------
        writer.Write("</div>")
    End Sub
End Class
End Namespace
