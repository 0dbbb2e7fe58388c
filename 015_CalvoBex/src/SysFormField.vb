' Holds the settings of one form field as plain values: names, caption, data type, width, format
' text, SQL operator, base table and field, extra SQL, default value, bracket counts, and
' condition and colour settings. Every property is a direct get/set pair over one private field,
' with no validation, conversion or side effects, so the values are only as consistent as the code
' that assigns them. No call order is required, and a new instance starts with the values in the
' field initializers.
Imports System
Public Class SysFormField
    ''' <summary>
    ''' ListDetailID and DBFieldIndex start at -1, while most other integer fields start at 0, so
    ''' code reading a freshly created instance should expect -1 here rather than 0.
    ''' </summary>
    Private m_lListDetailID As Integer = -1
    Private m_lDBFieldIndex As Integer = -1
    ''' <summary>
    ''' Every string field starts as an empty string rather than Nothing.
    ''' </summary>
    Private m_strFieldName As String = ""
    Private m_strFieldNameAs As String = ""
    Private m_strCurrentCaption As String = ""
    ''' <summary>
    ''' A new field defaults to the FieldChar data type, and the SQL operator below defaults to
    ''' SQLEqual.
    ''' </summary>
    Private m_lDataType As SysConst.SysFieldTypeConstants = SysConst.SysFieldTypeConstants.FieldChar
    ''' <summary>
    ''' MstTypeIndex starts at 2, not 0 like SubTypeIndex, so a reader of a new instance sees 2
    ''' here.
    ''' </summary>
    Private m_lMstTypeIndex As Integer = 2
    Private m_lSubTypeIndex As Integer = 0
    Private m_lWidth As Integer = 0
    Private m_strFormatText As String = ""
    Private m_lSQLOperator As SysConst.SysSQLOperatorConstants = SysConst.SysSQLOperatorConstants.SQLEqual

    Private m_strSubComponent As String = ""   'Sub form'
    Private m_strBaseTable As String = ""
    Private m_strBaseField As String = ""
    Private m_strBaseRename As String = ""
    Private m_strAttSQL As String = ""
    Private m_strDefaultVal As String = ""
    Private m_strTag As String = ""
    ''' <summary>
    ''' The two bracket counts and the condition and colour types are plain integers that start at
    ''' 0, and nothing in this class ties them to each other.
    ''' </summary>
    Private m_lBracketLeft As Integer = 0
    Private m_lBracketRight As Integer = 0
    Private m_lConditionType As Integer = 0
    Private m_lColorType As Integer = 0
    Private m_strColorScript As String = ""
    '----------------------------------------------'
    Public Property DBFieldIndex() As Integer
        Get
            Return m_lDBFieldIndex
        End Get
        Set(ByVal Value As Integer)
            m_lDBFieldIndex = Value
        End Set
    End Property
    Public Property ListDetailID() As Integer
        Get
            Return m_lListDetailID
        End Get
        Set(ByVal Value As Integer)
            m_lListDetailID = Value
        End Set
    End Property
    Public Property FieldName() As String
        Get
            Return m_strFieldName
        End Get
        Set(ByVal Value As String)
            m_strFieldName = Value
        End Set
    End Property
    Public Property FieldNameAS() As String
        Get
            Return m_strFieldNameAs
        End Get
        Set(ByVal Value As String)
            m_strFieldNameAs = Value
        End Set
    End Property
    Public Property CurrentCaption() As String
        Get
            Return m_strCurrentCaption
        End Get
        Set(ByVal Value As String)
            m_strCurrentCaption = Value
        End Set
    End Property
    Public Property DataType() As SysConst.SysFieldTypeConstants
        Get
            Return m_lDataType
        End Get
        Set(ByVal Value As SysConst.SysFieldTypeConstants)
            m_lDataType = Value
        End Set
    End Property
    Public Property MstTypeIndex() As Integer
        Get
            Return m_lMstTypeIndex
        End Get
        Set(ByVal Value As Integer)
            m_lMstTypeIndex = Value
        End Set
    End Property
    Public Property SubTypeIndex() As Integer
        Get
            Return m_lSubTypeIndex
        End Get
        Set(ByVal Value As Integer)
            m_lSubTypeIndex = Value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return m_lWidth
        End Get
        Set(ByVal Value As Integer)
            m_lWidth = Value
        End Set
    End Property
    Public Property FormatText() As String
        Get
            Return m_strFormatText
        End Get
        Set(ByVal Value As String)
            m_strFormatText = Value
        End Set
    End Property
    Public Property SQLOperator() As SysConst.SysSQLOperatorConstants
        Get
            Return m_lSQLOperator
        End Get
        Set(ByVal Value As SysConst.SysSQLOperatorConstants)
            m_lSQLOperator = Value
        End Set
    End Property
    Public Property SubComponent() As String
        Get
            Return m_strSubComponent
        End Get
        Set(ByVal Value As String)
            m_strSubComponent = Value
        End Set
    End Property
    Public Property BaseTable() As String
        Get
            Return m_strBaseTable
        End Get
        Set(ByVal Value As String)
            m_strBaseTable = Value
        End Set
    End Property
    Public Property BaseField() As String
        Get
            Return m_strBaseField
        End Get
        Set(ByVal Value As String)
            m_strBaseField = Value
        End Set
    End Property
    Public Property BaseRename() As String
        Get
            Return m_strBaseRename
        End Get
        Set(ByVal Value As String)
            m_strBaseRename = Value
        End Set
    End Property
    Public Property AttSQL() As String
        Get
            Return m_strAttSQL
        End Get
        Set(ByVal Value As String)
            m_strAttSQL = Value
        End Set
    End Property
    Public Property DefaultVal() As String
        Get
            Return m_strDefaultVal
        End Get
        Set(ByVal Value As String)
            m_strDefaultVal = Value
        End Set
    End Property
    Public Property Tag() As String
        Get
            Return m_strTag
        End Get
        Set(ByVal Value As String)
            m_strTag = Value
        End Set
    End Property
    Public Property BracketLeft() As Integer
        Get
            Return m_lBracketLeft
        End Get
        Set(ByVal Value As Integer)
            m_lBracketLeft = Value
        End Set
    End Property
    Public Property BracketRight() As Integer
        Get
            Return m_lBracketRight
        End Get
        Set(ByVal Value As Integer)
            m_lBracketRight = Value
        End Set
    End Property
    Public Property ConditionType() As Integer
        Get
            Return m_lConditionType
        End Get
        Set(ByVal Value As Integer)
            m_lConditionType = Value
        End Set
    End Property
    Public Property ColorType() As Integer
        Get
            Return m_lColorType
        End Get
        Set(ByVal Value As Integer)
            m_lColorType = Value
        End Set
    End Property
    Public Property ColorScript() As String
        Get
            Return m_strColorScript
        End Get
        Set(ByVal Value As String)
            m_strColorScript = Value
        End Set
    End Property
End Class
