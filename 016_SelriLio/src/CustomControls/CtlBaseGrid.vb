' Grid control that holds display settings plus lists of columns, row colors, cell colors and
' footer rows. GetOptions turns the settings and the Columns list into the body of a JavaScript
' object literal, without the outer braces. GetBgColorAttr turns the row and cell color lists into
' an HTML attribute string. GetOptions also changes state: with paging on, it switches the view
' model to Normal before building the string.
Option Explicit On
Option Strict On

Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Collections.Generic
Imports CalvoBex

Namespace CustomControls
Public Class CtlBaseGrid
    Inherits CtlBaseInput
    Implements INamingContainer

    Private m_strUrl As String = ""
    Private m_strLoadMsg As String = "loading ..."
    ''' <summary>
    ''' Written lowercased by GetOptions as mode:'local' or mode:'remote'.
    ''' </summary>
    Private m_eDataMode As EDataMode = EDataMode.Local
    Private m_bShowRowNumber As Boolean = False
    Private m_bSortable As Boolean = False
    Private m_bShowPagin As Boolean = False
    ''' <summary>
    ''' Sent as pageSize when paging or scroll view is on. Otherwise it is appended to the URL as
    ''' the rows parameter.
    ''' </summary>
    Private m_lPageSize As Integer = 50
    Private m_lstColumns As New List(Of ClsColumn)
    Private m_bWithHead As Boolean = True
    Private m_lstRowColor As New List(Of ClsRowColor)
    Private m_lstCellColor As New List(Of ClsCellColor)
    ''' <summary>
    ''' Defaults to ScrollView, but GetOptions overwrites it with Normal whenever ShowPagin is true.
    ''' </summary>
    Private m_eViewModel As EViewModel = EViewModel.ScrollView

    Private m_bShowFooter As Boolean = False
    Private m_lstFooterRow As New List(Of ClsFooterRow)
    Private m_cFooterBGColor As System.Drawing.Color = System.Drawing.Color.Pink

    Public Enum EDataMode
        [Local]
        Remote
    End Enum

    Public Enum EViewModel
        Normal
        ScrollView
    End Enum

    Public Property Url As String
        Get
            Return m_strUrl
        End Get
        Set(value As String)
            m_strUrl = value
        End Set
    End Property

    Public Property LoadMsg As String
        Get
            Return m_strLoadMsg
        End Get
        Set(value As String)
            m_strLoadMsg = value
        End Set
    End Property

    Public Property DataMode As EDataMode
        Get
            Return m_eDataMode
        End Get
        Set(value As EDataMode)
            m_eDataMode = value
        End Set
    End Property

    Public Property ViewModel As EViewModel
        Get
            Return m_eViewModel
        End Get
        Set
            m_eViewModel = Value
        End Set
    End Property

    Public Property IsHead As Boolean
        Get
            Return Me.m_bWithHead
        End Get
        Set(value As Boolean)
            Me.m_bWithHead = value
        End Set
    End Property

    Public Property ShowRowNumber As Boolean
        Get
            Return m_bShowRowNumber
        End Get
        Set(value As Boolean)
            m_bShowRowNumber = value
        End Set
    End Property


    Public Property Columns As List(Of ClsColumn)
        Get
            Return m_lstColumns
        End Get
        Set(ByVal value As List(Of ClsColumn))
            m_lstColumns = value
        End Set
    End Property


    Public Property ShowFooter As Boolean
        Get
            Return Me.m_bShowFooter
        End Get
        Set(value As Boolean)
            Me.m_bShowFooter = value
        End Set
    End Property

    Public Property FooterRows As List(Of ClsFooterRow)
        Get
            Return m_lstFooterRow
        End Get
        Set(ByVal value As List(Of ClsFooterRow))
            m_lstFooterRow = value
        End Set
    End Property

    Public Property FooterBGColor As System.Drawing.Color
        Get
            Return m_cFooterBGColor
        End Get
        Set(value As System.Drawing.Color)
            m_cFooterBGColor = value
        End Set
    End Property


    Public Property Sortable As Boolean
        Get
            Return m_bSortable
        End Get
        Set(value As Boolean)
            m_bSortable = value
        End Set
    End Property

    Public Property ShowPagin As Boolean
        Get
            Return m_bShowPagin
        End Get
        Set(value As Boolean)
            m_bShowPagin = value
        End Set
    End Property

    Public Property PageSize As Integer
        Get
            Return m_lPageSize
        End Get
        Set(value As Integer)
            m_lPageSize = value
        End Set
    End Property

    Public Property RowColors As List(Of ClsRowColor)
        Get
            Return m_lstRowColor
        End Get
        Set(ByVal value As List(Of ClsRowColor))
            m_lstRowColor = value
        End Set
    End Property

    Public Property CellColors As List(Of ClsCellColor)
        Get
            Return m_lstCellColor
        End Get
        Set(value As List(Of ClsCellColor))
            m_lstCellColor = value
        End Set
    End Property

    ''' <summary>
    ''' Example with all defaults and an empty URL: the result is
    ''' "pageSize:50,pagination:false,delay: 500,loadMsg: 'loading
    ''' ...',showHeader:true,striped:true,pageList:[...],mode:'local',fitColumns:
    ''' false,rownumbers:false". bIncludeColumn then decides whether a columns array is appended.
    ''' </summary>
    Public Function GetOptions(strID As String, strUrl As String, bIncludeColumn As Boolean) As Object
        Dim strAttrBase As String
        If m_bShowPagin = True Then
            ' The field itself is changed, so ViewModel stays Normal even if ShowPagin is later
            ' set back to false.
            m_eViewModel = EViewModel.Normal
        End If
        ' Only with no paging and Normal view is the size put into the URL instead. The appended
        ' text starts with "&", so strUrl must already carry a query string. For example,
        ' "d.ashx?x=1" with PageSize 50 becomes "d.ashx?x=1&rows=50&page=1".
        If m_bShowPagin = True Or m_eViewModel = EViewModel.ScrollView Then
            strAttrBase = "pageSize:" & m_lPageSize & ","
        Else
            strAttrBase = ""
            If strUrl <> "" Then
                strUrl = strUrl & "&rows=" & m_lPageSize & "&page=1"
            End If
        End If

        If strUrl <> "" Then
            ' strID and strUrl are placed unescaped inside single-quoted JavaScript strings, so a
            ' single quote in either ends the literal.
            strAttrBase = strAttrBase & "onShowPanel:function(){showPanel('" & strID & "','" & strUrl & "');},"
        End If

        ' Only Local mode with Sortable on writes remoteSort:false. In Remote mode, no remoteSort
        ' option is written at all.
        If m_eDataMode = EDataMode.Local And Me.m_bSortable Then
            strAttrBase = strAttrBase & "remoteSort:false,"
        End If

        If Me.m_eViewModel = EViewModel.ScrollView Then
            strAttrBase = strAttrBase & "view:scrollview,"
        End If

        ' Booleans are lowercased so they read as JavaScript true and false. The load message sits
        ' inside single quotes.
        strAttrBase = strAttrBase & "pagination:" & m_bShowPagin.ToString.ToLower & ",delay: 500,loadMsg: '" & m_strLoadMsg & "',showHeader:" & m_bWithHead.ToString.ToLower & ",striped:true,pageList:[10,20,30,40,50,60,70,80,90,100,110,120,130,140,150],mode:'" & m_eDataMode.ToString.ToLower & "',fitColumns: false,rownumbers:" & m_bShowRowNumber.ToString.ToLower

        ' Without columns, the string ends at the rownumbers value with no trailing comma.
        If bIncludeColumn = False Then Return strAttrBase

        Dim i As Integer = 0

        ' The nested brackets hold a single header row of column objects.
        strAttrBase = strAttrBase & ",columns: [["

        Dim strColName As String
        Dim strW As String
        For i = 0 To m_lstColumns.Count - 1
            strW = ""
            strColName = m_lstColumns.Item(i).FieldName

            If m_lstColumns.Item(i).Width > 0 Then
                strW = "width:" & m_lstColumns.Item(i).Width & ","
            End If

            ' Example: a column for field Name, title Name, width 80, sortable, aligned Right
            ' becomes {field:'Name',title:'Name',align:'right',width:80,sortable:true}.
            strAttrBase = strAttrBase & "{field:'" & strColName & "',title:'" & m_lstColumns.Item(i).Title & "',align:'" & m_lstColumns.Item(i).Align.ToString.ToLower & "'," & strW & "sortable:" & m_lstColumns.Item(i).Sortable.ToString.ToLower & "}"
            ' Commas go only between entries, so an empty Columns list gives "columns: [[]]".
            If i < m_lstColumns.Count - 1 Then
                strAttrBase = strAttrBase & ","
            End If
        Next

        strAttrBase = strAttrBase & "]]"

        Return strAttrBase
    End Function

    Protected Function GetBgColorAttr() As String
        ' The result is a whole attribute, name included, with its value in double quotes. For
        ' example, one row color with row 2 and color '#f00' and no cell colors gives
        ' abbrbgcolor="{rowcolors:[{row:2,color:'#f00'}],cellcolors:[]}".
        Dim strCode As String = "abbrbgcolor=""{"
        Dim i As Integer = 0
        strCode = strCode & "rowcolors:["
        For i = 0 To m_lstRowColor.Count - 1
            strCode = strCode & "{row:" & m_lstRowColor.Item(i).Row & ",color:'" & m_lstRowColor.Item(i).BgColor & "'}"
            If i < m_lstRowColor.Count - 1 Then
                strCode = strCode & ","
            End If
        Next

        strCode = strCode & "],cellcolors:["
        For i = 0 To m_lstCellColor.Count - 1
            ' VB has no backslash escapes, so each ' becomes two backslashes plus a quote: a'b
            ' becomes a\\'b. Value must not be Nothing, because Replace would throw. BgColor is
            ' inserted without any replacement.
            strCode = strCode & "{cell:" & m_lstCellColor.Item(i).Cell & ",value:'" & m_lstCellColor.Item(i).Value.Replace("'", "\\'").Replace("""", "\\""") & "',color:'" & m_lstCellColor.Item(i).BgColor & "'}"
            If i < m_lstCellColor.Count - 1 Then
                strCode = strCode & ","
            End If
        Next
        ' Closes the cellcolors array, then the object, then the attribute's double quote.
        strCode = strCode & "]}"""

        Return strCode
    End Function

End Class
End Namespace
