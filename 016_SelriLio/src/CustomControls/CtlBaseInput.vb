' Builds a composite input from a caption label, an optional query-condition drop-down and a main
' text box, and turns the text box into a jQuery EasyUI widget chosen by EControlType. OnInit
' creates the child controls from the caption and query settings, so those properties must be set
' before initialisation. Derived classes then call InitControl to pick the widget class and
' data-options. OnPreRender applies caption text, alignment, widths, colour and attached client
' events, then copies Value into the text box. On postback LoadPostData reads the operator and
' text back into fields and never reports a change.
Imports CalvoBex ' 线程的命名空间2011.01.18
Imports System.Web.UI ' 定义Web控件的命名空间
Imports System.Web.UI.WebControls ' 定义Web控件的命名空间
Imports System.ComponentModel

Namespace CustomControls
    Public Class CtlBaseInput
        Inherits CtlBase
        Implements IPostBackDataHandler

        ''' <summary>
        ''' Selects the EasyUI class that InitControl puts on the text box; Text, TextArea and
        ''' DataGrid all fall through to the plain textbox class.
        ''' </summary>
        Public Enum EControlType
            Text = 0
            TextArea = 1
            [Date] = 2
            DateTime = 3
            Time = 4
            Number = 5
            [Const] = 6
            MT = 7
            DataGrid = 8
            ComboTree = 9
        End Enum

        ''' <summary>
        ''' The child controls are created in OnInit and are Nothing before it; some members check
        ''' for Nothing, others assume initialisation has already run.
        ''' </summary>
        Dim m_ctlLblCaption As Label ' 标题
        Dim m_ctlcboCondition As DropDownList     '查询条件
        Dim m_ctltxtText As TextBox         ' 数据输入

        Dim m_lCapAlign As Align = Align.Left ' 标题对齐方式
        ''' <summary>
        ''' -1 keeps the label text set in OnInit; any other value makes OnPreRender replace the
        ''' label text with the caption that SetCtlCaption returns.
        ''' </summary>
        Dim m_lCaptionIndex As Integer = -1    '标题引用序号
        Dim m_strCaption As String = "" ' 标题文字
        Dim m_iCapWidth As Integer = G_lCapWidth ' 标题宽度
        Dim m_iCapHeight As Integer = G_lCtlHei ' 标题高度
        Dim m_bCapVisible As Boolean = True ' 标题是否可见

        Dim m_strTag As String = "" ' 标签名称
        ''' <summary>
        ''' Must be set before OnInit to get a condition drop-down; it also takes G_lQryWidth off
        ''' the text box width in CurrWidth.
        ''' </summary>
        Dim m_bQry As Boolean = False
        ''' <summary>
        ''' Pushed into the drop-down in OnPreRender and read back from the selected item's value on
        ''' postback; it is 0 when the first item is selected.
        ''' </summary>
        Dim m_lQryOperator As Integer = 0
        ''' <summary>
        ''' Round-trips through the text box: OnPreRender writes it out and LoadPostData reads it
        ''' back.
        ''' </summary>
        Dim m_strValue As String = "" ' 当前值
        Dim m_eControlType As EControlType = EControlType.Text
        Dim m_strDataOptions As String = ""
        ''' <summary>
        ''' Only SetReadOnly sets this, and it surfaces only as onlyselect in the DataOptions
        ''' getter.
        ''' </summary>
        Dim m_bReadOnly As Boolean = False
        Dim m_strPlaceHolder As String = ""
        Dim m_bAutoFocus As Boolean = False
        ''' <summary>
        ''' Exposes the child controls to derived classes; each is Nothing until OnInit has run.
        ''' </summary>
        Public ReadOnly Property CtlCaption As Label
            Get
                Return m_ctlLblCaption
            End Get
        End Property
        Public ReadOnly Property CtlCondition As DropDownList
            Get
                Return m_ctlcboCondition
            End Get
        End Property
        Public ReadOnly Property CtlTextBox As TextBox
            Get
                Return m_ctltxtText
            End Get
        End Property
        ' 标题内容
        Public Property Caption() As String
            Get
                Return m_strCaption
            End Get
            Set(ByVal Value As String)
                m_strCaption = Value
            End Set
        End Property
        ' 标题内容序号
        Public Property CaptionIndex() As Integer
            Get
                Return m_lCaptionIndex
            End Get
            Set(ByVal Value As Integer)
                If m_lCaptionIndex = Value Then Return
                m_lCaptionIndex = Value
            End Set
        End Property
        ' 标题对齐方式
        <Browsable(True), _
        DefaultValue(1)> _
        Public Property CapAlign() As Align
            Get
                Return m_lCapAlign
            End Get
            Set(ByVal Value As Align)
                If m_lCapAlign = Value Then Return
                m_lCapAlign = Value
            End Set
        End Property
        ' 标题宽度
        Public Property CapWidth() As Integer
            Get
                Return m_iCapWidth
            End Get
            Set(ByVal iWidth As Integer)
                m_iCapWidth = iWidth
            End Set
        End Property
        ' 标题高度
        Public Property CapHeight() As Integer
            Get
                Return m_iCapHeight
            End Get
            Set(ByVal iHeight As Integer)
                m_iCapHeight = iHeight
            End Set
        End Property
        ' 标题是否可见
        Public Property CapVisible() As Boolean
            Get
                Return m_bCapVisible
            End Get
            Set(ByVal bVisible As Boolean)
                m_bCapVisible = bVisible
            End Set
        End Property

        Public Property IsQuery() As Boolean
            Get
                Return m_bQry
            End Get
            Set(ByVal val As Boolean)
                m_bQry = val
            End Set
        End Property

        ''' <summary>
        ''' 水印文字
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PlaceHolder() As String
            Get
                Return m_strPlaceHolder
            End Get
            Set(ByVal val As String)
                m_strPlaceHolder = val
            End Set
        End Property

        ''' <summary>
        ''' 是否自动聚焦
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AutoFocus() As Boolean
            Get
                Return m_bAutoFocus
            End Get
            Set(ByVal val As Boolean)
                m_bAutoFocus = val
            End Set
        End Property

        Public Property QryOperator() As Integer
            Get
                Return m_lQryOperator
            End Get
            Set(ByVal val As Integer)
                m_lQryOperator = val
            End Set
        End Property

        ' 控件内容
        Public Property Value() As String
            Get
                Return m_strValue
            End Get
            Set(ByVal Value As String)
                m_strValue = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter prefixes the onlyselect and locked flags to the stored options. For example,
        ''' ReadOnly False, Locked True and stored "required:true" give
        ''' "onlyselect:false,locked:true,required:true"; with nothing stored the trailing comma is
        ''' omitted.
        ''' </summary>
        Public Property DataOptions() As String
            Get
                Dim strOnlyPart As String = "locked:" & Locked.ToString.ToLower()
                Dim strReadonlyPart As String = "onlyselect:" & m_bReadOnly.ToString.ToLower()
                If m_strDataOptions <> "" Then
                    Return strReadonlyPart & "," & strOnlyPart & "," & m_strDataOptions
                Else
                    Return strReadonlyPart & "," & strOnlyPart & m_strDataOptions
                End If
            End Get
            Set(ByVal Value As String)
                ' An empty value is stored but leaves any data-options attribute already written
                ' on the text box in place.
                m_strDataOptions = Value
                If m_strDataOptions <> "" Then
                    SetTextAttr("data-options", m_strDataOptions)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Width left for the text box. Caption width is subtracted when alignment is not Top and
        ''' the index is at least -1 or caption text exists, and G_lQryWidth is subtracted when
        ''' querying. Without a query and with a hidden caption the whole width is used. For
        ''' example, Width 300 and CapWidth 80 with no query give 220px. A result of zero or less
        ''' returns an empty Unit whose Value is 0, which callers treat as no width.
        ''' </summary>
        Private ReadOnly Property CurrWidth() As Unit
            Get
                Dim lWidth As Integer
                If Not m_lCapAlign = Align.Top And (m_lCaptionIndex >= -1 Or m_strCaption.Length > 0) Then
                    lWidth = m_iCapWidth
                Else
                    lWidth = 0
                End If

                If m_bQry Then
                    lWidth += G_lQryWidth
                End If

                lWidth = CInt(Me.Width.Value - lWidth)
                If m_bQry = False And m_bCapVisible = False Then
                    lWidth = CInt(Me.Width.Value)
                End If
                If lWidth > 0 Then Return Unit.Pixel(lWidth)
                Dim emptyUnit As System.Web.UI.WebControls.Unit
                Return emptyUnit
            End Get
        End Property

        ''' <summary>
        ''' Composes the client ID as the container ID, "_" and the child ID, for example
        ''' "ctl1_ctlMain"; before OnInit it falls back to the container's own ID.
        ''' </summary>
        Protected ReadOnly Property TextClientID As String
            Get
                If m_ctltxtText Is Nothing Then Return Me.ClientID
                Return Me.ClientID & "_" & m_ctltxtText.ID
            End Get
        End Property

        Protected Sub SetTextValue(strValue As String)
            m_ctltxtText.Text = strValue
        End Sub

        ''' <summary>
        ''' A value containing "&amp;" after its first character is applied by a client script
        ''' registered under a fresh GUID key, so each such call adds its own script. That script
        ''' writes data-options whatever the attribute name is; other values become a server-side
        ''' attribute. The call does nothing before OnInit.
        ''' </summary>
        Protected Sub SetTextAttr(strAttrName As String, strAttrValue As String)
            If Not m_ctltxtText Is Nothing Then
                If strAttrValue.IndexOf("&") > 0 Then
                    Dim strKey As String = Guid.NewGuid().ToString()
                    RunScript(strKey, "$('#" & TextClientID & "').attr('data-options'," & """" & strAttrValue & """" & ")")
                Else
                    m_ctltxtText.Attributes.Add(strAttrName, strAttrValue)
                End If

            End If
        End Sub

        ''' <summary>
        ''' Maps the control type to an EasyUI widget name, styles the text box and assembles the
        ''' final data-options, which the DataOptions setter writes out. It must run after OnInit,
        ''' because the NotNull, placeholder and autofocus branches use the text box without a
        ''' check.
        ''' </summary>
        Protected Overloads Sub InitControl(eCtlType As EControlType, strDataOptions As String)
            Dim strType As String
            Select Case eCtlType
                Case EControlType.Date : strType = "datebox"
                Case EControlType.DateTime : strType = "datetimebox"
                Case EControlType.Time : strType = "timespinner"
                Case EControlType.Const : strType = "combobox"
                Case EControlType.MT : strType = "combogrid"
                Case EControlType.Number : strType = "numberbox"
                Case EControlType.ComboTree : strType = "combotree"
                Case Else : strType = "textbox"
            End Select

            m_eControlType = eCtlType
            If m_ctltxtText IsNot Nothing Then
                ' This width (CurrWidth - 11) applies only to Text and TextArea. OnPreRender sets
                ' the width to CurrWidth - 6 for non-percent widths, so whichever of the two runs
                ' last decides it.
                If CurrWidth.Value > 0 And (m_eControlType = EControlType.Text Or m_eControlType = EControlType.TextArea) Then
                    m_ctltxtText.Style("width") = CStr(CurrWidth.Value - 11) & "px"
                End If
                If UseDefaultStyle Then
                    If strType <> "" Then
                        m_ctltxtText.Attributes("class") = "easyui-" & strType
                    Else
                        m_ctltxtText.Attributes("class") = "combo"
                    End If
                    If strType = "" Then
                        m_ctltxtText.Attributes("abbrtype") = eCtlType.ToString.ToLower
                    Else
                        m_ctltxtText.Attributes("abbrtype") = strType
                    End If
                End If
            End If

            ' Drops one trailing comma: "a:1,b:2," becomes "a:1,b:2". The AndAlso keeps Substring
            ' from running on an empty string.
            If strDataOptions <> "" AndAlso strDataOptions.Substring(strDataOptions.Length - 1) = "," Then
                strDataOptions = strDataOptions.Substring(0, strDataOptions.Length - 1)
            End If
            ' Required fields get "required:true" in front, for example "valueField:'v'" becomes
            ' "required:true,valueField:'v'", plus an empty HTML required attribute.
            If NotNull Then
                If strDataOptions <> "" Then strDataOptions = "," & strDataOptions
                strDataOptions = "required:true" & strDataOptions
                m_ctltxtText.Attributes("required") = ""
            End If
            If m_strPlaceHolder <> "" Then
                m_ctltxtText.Attributes("placeholder") = PlaceHolder
            End If
            If m_bAutoFocus Then
                m_ctltxtText.Attributes("autofocus") = ""
            End If
            Me.DataOptions = strDataOptions
        End Sub

        ''' <summary>
        ''' Marks the text box with abbrreadonly and sets the flag that the DataOptions getter
        ''' reports as onlyselect:true.
        ''' </summary>
        Public Sub SetReadOnly()
            m_bReadOnly = True
            If Not m_ctltxtText Is Nothing Then
                m_ctltxtText.Attributes("abbrreadonly") = "readonly"
            End If
        End Sub

        ''' <summary>
        ''' Returns a jQuery expression string such as $('#ctl1 input[type="text"]:visible:last'),
        ''' so that scripts reach the last visible input rather than hidden ones. This relies on
        ''' OnInit adding the main text box after the drop-down.
        ''' </summary>
        Public Function GetJQObj() As String
            Dim strTagType As String
            If m_eControlType = EControlType.TextArea Then
                strTagType = "textarea"
            Else
                strTagType = "input[type=""text""]"
            End If
            Return "$('#" & Me.ClientID & " " & strTagType & ":visible:last')"
        End Function

        ''' <summary>
        ''' Strips a leading "on" in any case ("OnClick" becomes "Click") before binding. sEvent is
        ''' inserted as a raw JavaScript expression.
        ''' </summary>
        Public Sub BindEvent(sKey As String, sEvent As String)
            Dim rand As New System.Random
            If sKey.IndexOf("on", StringComparison.InvariantCultureIgnoreCase) = 0 Then
                sKey = sKey.Substring(2)
            End If
            Me.RunScript(GetJQObj() & ".bind('" & sKey & "', " & sEvent & ")")
        End Sub

        ''' <summary>
        ''' Chooses the client event that calls OnFormChg(): 0 uses change, 1 uses keyup, 2, 4 and 5
        ''' use keypress, and 3 or any other value adds nothing. OnPreRender passes 4.
        ''' </summary>
        Public Sub GetFormChangeScript(ByVal lCtlType As Integer)
            Dim strCtlID As String = ""
            Select Case lCtlType
                Case 0
                    SetAttrubute("onchange", "OnFormChg()")
                Case 1
                    SetAttrubute("onkeyup", "OnFormChg()")
                Case 2

                    SetAttrubute("onkeypress", "OnFormChg()")
                Case 3
                Case 4
                    SetAttrubute("onkeypress", "OnFormChg()")
                Case 5
                    SetAttrubute("onkeypress", "OnFormChg()")
            End Select
        End Sub

        ''' <summary>
        ''' Sets the attribute in the browser via a registered script; sValue is placed between
        ''' single quotes exactly as given.
        ''' </summary>
        Public Sub SetAttrubute(sAttr As String, sValue As String)
            Me.RunScript(GetJQObj() & ".attr('" & sAttr & "', '" & sValue & "')")
        End Sub

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            ' nowrap keeps the caption, drop-down and text box on one line.
            Me.Style("white-space") = "nowrap"

            ' 标题
            m_ctlLblCaption = New Label
            m_ctlLblCaption.Text = m_strCaption
            m_ctlLblCaption.Style("width") = CStr(m_iCapWidth) & "px"
            m_ctlLblCaption.Style("height") = CStr(m_iCapHeight) & "px"
            m_ctlLblCaption.Style("vertical-align") = "top"
            m_ctlLblCaption.Style("line-height") = CStr(m_iCapHeight) & "px"
            m_ctlLblCaption.Style("display") = "inline-block"
            m_ctlLblCaption.Style("padding-right") = "5px"

            ' Fixed child IDs; TextClientID and any client script that uses "_ctlMain" depend on
            ' them.
            m_ctlLblCaption.ID = "ctlQry"
            ' Visibility is taken once here, so later CapVisible changes alter only the CurrWidth
            ' calculation.
            m_ctlLblCaption.Visible = m_bCapVisible

            m_ctlLblCaption.CssClass = "caption"

            Me.Controls.Add(m_ctlLblCaption)

            If m_bQry Then
                m_ctlcboCondition = New DropDownList
                m_ctlcboCondition.ID = "ctlcboCondition"
                m_ctlcboCondition.Attributes("class") = "easyui-combobox"
                m_ctlcboCondition.Attributes("data-options") = "panelHeight:'auto'"
                ' TabIndex -1 takes the condition drop-down out of the tab order.
                m_ctlcboCondition.TabIndex = -1
                m_ctlcboCondition.Style("display") = "inline-block"
                m_ctlcboCondition.Attributes("abbrType") = "qry"

                m_ctlcboCondition.Style("width") = CStr(G_lQryWidth) & "px"
                m_ctlcboCondition.Style("height") = CStr(G_lCtlHei) & "px" ' 高度,公用变量

                Me.Controls.Add(m_ctlcboCondition)
            End If

            m_ctltxtText = New TextBox
            m_ctltxtText.ID = "ctlMain"
            m_ctltxtText.Attributes("padding") = "0px 3px"
            ' Percentage heights leave the text box height to the container; otherwise the shared
            ' default height is applied.
            If Me.Height.ToString.IndexOf("%") < 0 Then
                m_ctltxtText.Style("height") = CStr(G_lCtlHei) & "px" ' 高度,公用变量
            End If
            m_ctltxtText.Attributes("abbrid") = Me.ClientID

            Me.Controls.Add(m_ctltxtText)
        End Sub

        ''' <summary>
        ''' Used by derived controls after OnInit; the extra 2px allows for the border.
        ''' </summary>
        Protected Sub AddHeight()
            m_ctltxtText.Style("height") = CStr(G_lCtlHei + 2) & "px" ' 高度,公用变量,加2是多加边框
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            MyBase.OnPreRender(e)
            ' Registering ensures LoadPostData runs on each postback even when the control's own
            ' key is not posted.
            Page.RegisterRequiresPostBack(Me)

            ' The colour and event scripts target GetJQObj, so they act on the visible input in
            ' the browser.
            If ColorCtrl.Length > 0 Then RunScript(GetJQObj() & ".css({background:'" & ColorCtrl & "'})")
            If Locked Then m_ctltxtText.Attributes("abbrdisabled") = "disabled"

            If [Locked] = False Then
                ' 2008.04.25 ADD
                If Len(Me.AttEvents) > 0 Then
                    Dim lNumEvent As Integer = Svc.SB_SeperateGetCount(Me.AttEvents, ";")
                    Dim strEventItem As String
                    For lEAIdx As Integer = 1 To lNumEvent
                        strEventItem = Svc.SB_SeperateGetItem(Me.AttEvents, lEAIdx, ";")
                        SetAttrubute(Svc.SB_SeperateGetItem(strEventItem, 1, "|"), Svc.SB_SeperateGetItem(strEventItem, 2, "|"))
                    Next
                End If
            End If

            If [Locked] = False Then
                ' 2008.04.25 ADD
                If Me.IsChkChange Then GetFormChangeScript(4)
            End If
            ' The caption is resolved again on every render; only a non -1 index pushes the result
            ' into the label.
            m_strCaption = SetCtlCaption(Svc, m_strCaption, m_lCaptionIndex, True)
            If m_lCaptionIndex <> -1 Then m_ctlLblCaption.Text = m_strCaption
            ' Top floats the label left instead of aligning its text, and any value not listed
            ' aligns right.
            Select Case m_lCapAlign
                Case Align.Center
                    m_ctlLblCaption.Style("text-align") = "center"
                Case Align.Left
                    m_ctlLblCaption.Style("text-align") = "left"
                Case Align.Top
                    m_ctlLblCaption.Style("float") = "left"
                Case Else
                    m_ctlLblCaption.Style("text-align") = "right"
            End Select

            If m_bQry Then SetCboValue(m_ctlcboCondition, m_lQryOperator)
            ' For example, Width 300, CapWidth 80 and no query give 220 - 6 = 214px; if no width
            ' is left the box falls back to 120px.
            If Me.Width.ToString.IndexOf("%") < 0 Then
                If Me.CurrWidth.Value > 0 Then
                    m_ctltxtText.Style("width") = CStr(Me.CurrWidth.Value - 6) & "px"
                Else
                    m_ctltxtText.Style("width") = "120px"
                End If
            End If
            ' An explicit pixel Height overrides the default height set in OnInit.
            If Me.Height.ToString.IndexOf("%") < 0 And Not Me.Height = Unit.Empty Then
                m_ctltxtText.Style("height") = CStr(Me.Height.Value) & "px"
            End If
            m_ctltxtText.Text = m_strValue
        End Sub

        ''' <summary>
        ''' Reads the state already loaded into the child controls rather than postCollection.
        ''' Returning False means RaisePostDataChangedEvent is not requested.
        ''' </summary>
        Public Function LoadPostData(postDataKey As String, postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            m_lQryOperator = 0
            ' A selected index of 0 (the first item) leaves the operator at 0, the same as no
            ' selection.
            If m_bQry AndAlso m_ctlcboCondition.SelectedIndex > 0 Then
                m_lQryOperator = Convert.ToInt32(m_ctlcboCondition.Items(m_ctlcboCondition.SelectedIndex).Value)
            End If
            m_strValue = m_ctltxtText.Text
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            Return
        End Sub
    End Class
End Namespace
