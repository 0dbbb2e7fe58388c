' Describes one grid column. CtlBaseGrid.GetOptions reads only FieldName, Title, Align, Width and
' Sortable from it and writes them into the client column list. The remaining properties are plain
' storage: Control, Froze, Locked, DefaultValue and AttScript. Each constructor assigns through
' the public properties, so Align passes through the same enum conversion as any caller's
' assignment. Constructors without a width or alignment leave the field defaults in place.
Option Explicit On

Imports CalvoBex

Namespace CustomControls
Public Class ClsColumn
    Private m_strFieldName As String = ""
    Private m_strTitle As String = ""
    ''' <summary>
    ''' Zero, the default, makes GetOptions leave width out of this column's entry. Negative values
    ''' are left out the same way.
    ''' </summary>
    Private m_lWidth As Integer = 0
    Private m_bSortable As Boolean = False
    ''' <summary>
    ''' Kept as modCtlCommon.Align but exposed as CtlBase.Align, so every read and write converts
    ''' between the two enums.
    ''' </summary>
    Private m_eAlign As modCtlCommon.Align = modCtlCommon.Align.Left
    Private m_bFroze As Boolean = False
    Private m_bLocked As Boolean = False
    ''' <summary>
    ''' Starts as Nothing, unlike the other string fields, which start as "".
    ''' </summary>
    Private m_strDefaultValue As String = Nothing
    Private m_ctlControl As Object
    Private m_strAttScript As String = ""

    Public Property FieldName As String
        Get
            Return m_strFieldName
        End Get
        Set(value As String)
            m_strFieldName = value
        End Set
    End Property

    Public Property Control As Object
        Get
            Return m_ctlControl
        End Get
        Set(value As Object)
            m_ctlControl = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return m_strTitle
        End Get
        Set(value As String)
            m_strTitle = value
        End Set
    End Property

    Public Property Width As Integer
        Get
            Return m_lWidth
        End Get
        Set(value As Integer)
            m_lWidth = value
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

    Public Property Froze As Boolean
        Get
            Return m_bFroze
        End Get
        Set(value As Boolean)
            m_bFroze = value
        End Set
    End Property

    Public Property Locked As Boolean
        Get
            Return m_bLocked
        End Get
        Set(value As Boolean)
            m_bLocked = value
        End Set
    End Property

    Public Property Align As CtlBase.Align
        Get
            ' CType converts between the enums by underlying number, not by member name. The two
            ' enums therefore stay in step only while their members have matching values.
            ' GetOptions lowercases the returned member name, so Center becomes 'center'.
            Return CType(m_eAlign, CtlBase.Align)
        End Get
        Set(value As CtlBase.Align)
            m_eAlign = CType(value, modCtlCommon.Align)
        End Set
    End Property

    Public Property DefaultValue As String
        Get
            Return m_strDefaultValue
        End Get
        Set(value As String)
            m_strDefaultValue = value
        End Set
    End Property

    Public Property AttScript As String
        Get
            Return m_strAttScript
        End Get
        Set(value As String)
            m_strAttScript = value
        End Set
    End Property

    Public Sub New(sFieldName As String, sTitle As String, lWidth As Integer, bSortable As Boolean, eAlign As CtlBase.Align)
        FieldName = sFieldName
        Sortable = bSortable
        Title = sTitle
        Width = lWidth
        Align = eAlign
    End Sub

    ''' <summary>
    ''' Width stays 0 and Align stays Left. GetOptions therefore writes align:'left' and no width
    ''' for such a column.
    ''' </summary>
    Public Sub New(sFieldName As String, sTitle As String, bSortable As Boolean)
        FieldName = sFieldName
        Title = sTitle
        Sortable = bSortable
    End Sub

    ''' <summary>
    ''' Like the three-argument constructor, this leaves Width 0 and Align Left, and it also stores
    ''' the control.
    ''' </summary>
    Public Sub New(sFieldName As String, ctlControl As Object, sTitle As String, bSortable As Boolean)
        FieldName = sFieldName
        Control = ctlControl
        Title = sTitle
        Sortable = bSortable
    End Sub

    Public Sub New(sFieldName As String, ctlControl As Object, sTitle As String, lWidth As Integer, bSortable As Boolean, eAlign As CtlBase.Align)
        FieldName = sFieldName
        Control = ctlControl
        Sortable = bSortable
        Title = sTitle
        Width = lWidth
        Align = eAlign
    End Sub
End Class
End Namespace
