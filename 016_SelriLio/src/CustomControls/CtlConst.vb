' Specialises the input control as an EasyUI combobox. Its items come from the Items list, or from
' the service's constant table when ConstType is positive and Items is empty. At prerender
' InitOptions fills the list and emits it as a JavaScript array named after the text box client ID
' plus "_dt". It then passes combobox options that reference that array to InitControl. A
' multiple-selection value is restored by a client call, and ClsItemData holds each value/text
' pair.
Imports CalvoBex ' 线程的命名空间2011.01.18
Imports System.ComponentModel ' 定义Web控件的命名空间
Imports System.Web.UI ' 定义Web控件的命名空间
Imports System.Web.UI.WebControls ' 定义Web控件的命名空间

Namespace CustomControls
    Public Class CtlConst
        Inherits CtlBaseInput

        ''' <summary>
        ''' Integer-backed. The default -1 and a True assignment both read as True, and only setting
        ''' IsMustSel to False (stored as 0) makes InitCombox add the blank "-1" entry.
        ''' </summary>
        Private m_bMustSel As Integer = -1
        Private m_lstItem As New List(Of ClsItemData)
        Private m_bSelectOnly As Boolean = False
        Private m_bMultiple As Boolean = False
        ''' <summary>
        ''' When True, a list item that matches the current Value as an integer replaces Value with
        ''' the item's own text.
        ''' </summary>
        Private m_bDefValue As Boolean = False
        Private m_lConstType As Integer = 0
        ''' <summary>
        ''' Set to "0" when the loaded list contains item 0, and emitted as the def option.
        ''' </summary>
        Private m_strDefValue As String = ""
        ''' <summary>
        ''' strID is the text box client ID, and strFmt receives a client formatter that maps values
        ''' to texts through the emitted array. The order matters: InitCombox fills the list, then
        ''' the array script is registered, then InitControl receives options that reference the
        ''' array by name.
        ''' </summary>
        Public Sub InitOptions(oPage As Page, strID As String, ByRef strFmt As String)
            Dim strDtData As String, strDtName As String, strDefValue As String, strDataOptions As String
            Dim strText As String
            Dim lNumVal As Integer = 0
            ' 控件初始化=============================================================
            InitCombox(oPage)
            If m_bSelectOnly Then SetReadOnly()
            ' 控件的下拉列表 ==============================================
            strDtName = strID & "_dt"

            strText = ""
            For idx As Integer = 0 To m_lstItem.Count - 1
                ' For example, items (1,"A") and (2,"B") with strID "c_ctlMain" produce "var
                ' c_ctlMain_dt=[{value:'1', text:'A'},{value:'2', text:'B'}];"; both fields are
                ' JavaScript-encoded.
                strText &= "{value:'" & System.Web.HttpUtility.JavaScriptStringEncode(m_lstItem(idx).Value) & "', text:'" & System.Web.HttpUtility.JavaScriptStringEncode(m_lstItem(idx).Text) & "'}"
                If idx < m_lstItem.Count - 1 Then strText &= ","
            Next

            RunScript(oPage, strDtName, "var " & strDtName & "=[" & strText & "];")
            strDefValue = ""
            strDataOptions = ""
            strText = "panelHeight:'auto',"
            ' Lists of more than 10 items drop panelHeight:'auto', leaving the panel height to the
            ' widget.
            If m_lstItem.Count > 10 Then
                strText = ""
            End If
            ' onSelect triggers change on the first visible input beside the text box, so change
            ' handlers attached to it run after a pick.
            strDataOptions = strText & "valueField:'value',textField:'text',def:'" & Me.m_strDefValue & "',data:" & strDtName & ",onSelect:function(rec){$('#" & strID & "').parent().find('input:visible:eq(0)').trigger('change');}"

            If m_bMultiple Then
                strDataOptions &= ",multiple:true"
            End If
            strFmt = "function(val){return getConstFmt(" & strDtName & ", val);}"
            InitControl(EControlType.Const, strDataOptions)
        End Sub

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            ' The query drop-down exists only after the base OnInit, so it is filled here, after
            ' that call.
            If IsQuery Then
                InitQryCbo(2, CtlCondition)
            End If
            ' AddHeight touches the text box, which the base OnInit creates, so it must follow
            ' that call.
            Me.AddHeight()
        End Sub

        Public Property IsMustSel() As Boolean
            Get
                Return m_bMustSel
            End Get
            Set(ByVal value As Boolean)
                m_bMustSel = IIf(value = True, True, False)
            End Set
        End Property

        Public Property IsMultiple() As Boolean
            Get
                Return m_bMultiple
            End Get
            Set(ByVal value As Boolean)
                m_bMultiple = value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the caller's list itself, so later changes to that list still affect
        ''' this control before rendering.
        ''' </summary>
        Public Property Items() As List(Of ClsItemData)
            Get
                Return m_lstItem
            End Get
            Set(ByVal value As List(Of ClsItemData))
                m_lstItem = value
            End Set
        End Property

        Public Property IsSelectOnly() As Boolean
            Get
                Return m_bSelectOnly
            End Get
            Set(ByVal value As Boolean)
                m_bSelectOnly = value
            End Set
        End Property

        Public Property IsDefValue() As Boolean
            Get
                Return m_bDefValue
            End Get
            Set(ByVal value As Boolean)
                m_bDefValue = value
            End Set
        End Property

        Public Property ConstType() As Integer
            Get
                Return m_lConstType
            End Get
            Set(ByVal val As Integer)
                m_lConstType = val
            End Set
        End Property

        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            ' The base prerender runs first, so widths, caption and text box value are set before
            ' the combobox options are built.
            MyBase.OnPreRender(e)
            Dim strFmt As String = ""
            Me.InitOptions(Page, TextClientID, strFmt)

            Dim arrVal() As String = Split(Me.Value, ",")
            If m_bMultiple Then
                ' Multiple-selection values are passed JavaScript-encoded to a client function
                ' that restores the selection.
                RunScript("initMulitComboBox('" & TextClientID & "', '" & System.Web.HttpUtility.JavaScriptStringEncode(Value) & "');")
            End If
        End Sub

        ''' <summary>
        ''' Loads items only when ConstType is positive, no items were supplied and a service is
        ''' available. Value is parsed as an integer (0 when not numeric), so with IsDefValue a
        ''' Value of "05" matches item "5" and becomes "5". List entries that are not numeric make
        ''' Convert.ToInt32 throw.
        ''' </summary>
        Private Sub InitCombox(oPage As Page)
            Dim lVal As Integer
            Dim lCount As Integer, strList As String, strItem As String

            Integer.TryParse(Value, lVal)
            If (m_lConstType > 0) Then


                ' Tries to obtain Svc from the page when it is not set yet.
                If Svc Is Nothing Then G_GetPageSvc(oPage, Svc)
                If m_lstItem.Count > 0 Or Svc Is Nothing Then Exit Sub
                ' 得到当前的内容
                strList = Svc.DB_ConstGetAll(True, m_lConstType)

                m_lstItem.Clear()
                If m_bMustSel = False Then m_lstItem.Add(New ClsItemData("-1", "")) ' 增加一个空内容

                ' 对内容中的选项列表进行分解
                For lIdx As Integer = 1 To Svc.SB_SeperateGetCount(strList, ",")
                    strItem = Svc.SB_SeperateGetItem(strList, lIdx, ",")
                    m_lstItem.Add(New ClsItemData(strItem, Svc.DB_ConstConvert(True, m_lConstType, Convert.ToInt32(strItem))))
                    If Convert.ToInt32(strItem) = 0 Then m_strDefValue = "0"
                    If m_bDefValue AndAlso strItem = Convert.ToString(lVal) Then Me.Value = strItem
                Next

            End If
        End Sub
    End Class

    ''' <summary>
    ''' One combobox entry; the one-argument constructor uses the same string for value and text.
    ''' </summary>
    Public Class ClsItemData
        Public Property Value() As String
        Public Property Text() As String

        Public Sub New(sValue As String, sText As String)
            Me.Value = sValue
            Me.Text = sText
        End Sub

        Public Sub New(sText As String)
            Me.Value = sText
            Me.Text = sText
        End Sub
    End Class
End Namespace
