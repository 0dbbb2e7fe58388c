' Looks up master-data records whose table and column names are not fixed but are resolved per
' maintain type through MTSvc_GetMaintainFieldName, which reads them from G_Array after
' DBSys_CheckArray. In the SELECT that MTSvc_ExactSearch builds, field type 0 serves as the table
' and field type 1 as the key column. Its results reach callers through ByRef arguments, and
' MTSvc_GetFieldContent wraps it to return a single description. The name and select-text lookups
' log any error through G_WriteDebug and return an empty string instead of raising it.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Module modMT
	
    ''精确的搜索记录是否存在
    '' lMaintainType:主类对象
    '' strNo: 主键
    '' strSubNo: 子项目代码
    '' strMainName: 主键描述
    Public Function MTSvc_ExactSearch(ByRef G_Connection As SqlClient.SqlConnection, ByVal lMaintainType As SysConst.MaintainTypeConstants, ByVal strNo As String, ByRef strSubNo As String, ByRef strMainName As String, ByRef strSubName As String) As Boolean
        Dim G_rs As DataSet
        Dim strSQL As String

        If DBSys_IsDBConnectNet(G_Connection) = False Then
            MTSvc_ExactSearch = False
            Exit Function
        End If

        strSQL = "Select " & MTSvc_GetMaintainFieldName(lMaintainType, 1, 0) & ","
        strSQL = strSQL & MTSvc_GetMaintainFieldName(lMaintainType, 3, 0) & ","
        strSQL = strSQL & MTSvc_GetMaintainFieldName(lMaintainType, 4, 0) & ","
        strSQL = strSQL & MTSvc_GetMaintainFieldName(lMaintainType, 2, 0)
        strSQL = strSQL & " From " & MTSvc_GetMaintainFieldName(lMaintainType, 0, 0)
        strSQL = strSQL & " Where " & MTSvc_GetMaintainFieldName(lMaintainType, 1, 0) & "='" & modSQL.FC_FormatSQLString(strNo) & "'"

        G_rs = DBSys_ExecSelectSQLNet(G_Connection, (strSQL), "")
        If DBSys_Eof(G_rs) Then
            MTSvc_ExactSearch = False
        Else
            ' Item indices follow the SELECT order, not the field type numbers: item 1 is field
            ' type 3, item 2 is field type 4 and item 3 is field type 2. Only the first row is
            ' read if several share the key.
            strMainName = DBCvt_MyTrim(G_rs.Tables(0).Rows(0).Item(1))
            strSubName = DBCvt_MyTrim(G_rs.Tables(0).Rows(0).Item(2))
            strSubNo = DBCvt_MyTrim(G_rs.Tables(0).Rows(0).Item(3))
            MTSvc_ExactSearch = True
        End If
    End Function


    ' 功能:获取指定类型的基础资料代码名称
    ' 输入参数:
    '           G_Connection : 连接
    '           lMaintainType: 基础资料类型
    '           strNo : 编号
    ' 输出参数:
    '           基础资料描述
    ' 函数调用：
    '           无

    Public Function MTSvc_GetFieldContent(ByRef G_Connection As SqlClient.SqlConnection, ByVal lMaintainType As SysConst.MaintainTypeConstants, ByVal strNo As String) As String
        Dim strContent As String
        Dim strTemp As String
        Dim strNo2 As String

        strContent = ""
        strTemp = ""
        strNo2 = ""
        ' For rgPort the description comes from field type 4 (the strSubName output), and for
        ' every other type from field type 3; a failed search gives an empty string.
        If MTSvc_ExactSearch(G_Connection, lMaintainType, strNo, strNo2, strContent, strTemp) Then
            If lMaintainType = SysConst.MaintainTypeConstants.rgPort Then
                MTSvc_GetFieldContent = strTemp
            Else
                MTSvc_GetFieldContent = strContent
            End If
        Else
            MTSvc_GetFieldContent = ""
        End If
    End Function


    ' 功能:返回根据指定的语言返回对应的字段名称
    '      调用此函数前必须先初始化全局数据(DBSys_CheckArray)
    ' 输入参数:
    '           lLanguage: 语言
    '           lMTType: 类型
    '           lFieldType: 字段类型
    ' 输出参数:
    '           无
    ' 函数调用：
    '           无
    Public Function MTSvc_GetMaintainFieldName(ByVal lMTType As SysConst.MaintainTypeConstants, ByVal lFieldType As Integer, ByVal lLanguage As Integer) As String
        Dim strErr As String
        Dim strTemp(4) As String

        '获取指定语言的字段名称
        On Error GoTo GetFieldNameByLanguage_Err

        Call DBSys_CheckArray()
        MTSvc_GetMaintainFieldName = G_Array.GetMTFieldName(lMTType, lFieldType, lLanguage)


        Exit Function
GetFieldNameByLanguage_Err:
        MTSvc_GetMaintainFieldName = ""
        ' The log text is the five parts joined with no separator before the error message. For
        ' example, type 2 and field 1 give MTType=2 FieldType=1 followed directly by the error
        ' text.
        strTemp(0) = "MTType=" : strTemp(1) = CStr(lMTType) : strTemp(2) = " FieldType=" : strTemp(3) = CStr(lFieldType) : strTemp(4) = ErrorToString()
        strErr = String.Concat(strTemp)
        Call G_WriteDebug("GetFieldNameByLanguage", strErr)
    End Function


    ' 功能:获取指定类型的选择表达式语句
    ' 输入参数:
    '           lLanguage :语言
    '           lMTType: 基础资料类型
    ' 输出参数:
    '           表达式语句
    ' 函数调用:
    '           无

    Public Function MTSvc_GetMaintainSelSQL(ByVal lLanguage As Integer, ByVal lMTType As SysConst.MaintainTypeConstants) As String
        ' Takes the language first and the type second, unlike MTSvc_GetMaintainFieldName and
        ' G_Array.GetMTSelSQL, which take the type first, so callers must pass arguments in this
        ' order.
        On Error GoTo MTSvc_GetMaintainSelSQL_Err

        Call DBSys_CheckArray()
        MTSvc_GetMaintainSelSQL = G_Array.GetMTSelSQL(lMTType, lLanguage)

        Exit Function
MTSvc_GetMaintainSelSQL_Err:
        MTSvc_GetMaintainSelSQL = ""
        Call G_WriteDebug("MTSvc_GetMaintainSelSQL", ErrorToString())
    End Function
End Module
