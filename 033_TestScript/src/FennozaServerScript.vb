' Holds the shared connection string and two parallel sets of ADO connection, SysArray and
' SysServer objects: a main set and a _Compare set.
Imports System
Imports System.Data.OleDb
Imports System.Reflection
Imports CalvoBex

Module FennozaServerScript
    Public G_ConnStr As String = ""
    Public oConn As New ADODB.Connection     '数据源
    Public oArray As New SysArray            '数据源
    Public g_objservice As New SysServer '定义一个数据源

    Public oConn_Compare As New ADODB.Connection     '数据源
    Public oArray_Compare As New SysArray            '数据源
    Public g_objservice_Compare As New SysServer    '定义一个数据源
End Module
