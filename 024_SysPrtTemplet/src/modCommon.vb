' Holds G_objService, the single SysServer instance that the handlers and modules here use for
' database work and helper routines, along with small helpers built on it. G_CheckConnect must run
' before any database work in a request. The SystemSet helpers read and write settings keyed by
' SetIndex.
Option Strict On
Option Explicit On
Imports System.Data.SqlClient

Imports ADODB

Imports System.Xml
Imports System.Web
Imports CalvoBex

Module modCommon
#Region "公用变量定义"
    '公共函数
    Public G_objService As New SysServer
#End Region

#Region "检测并且重连服务器"
    Public Sub G_CheckConnect(Optional ByVal bLogin As Boolean = False)
        '检测连接，失败则按照当前配置参数连接数据库
        Dim objConn As ADODB.Connection
        Dim bOK As Boolean

        objConn = CType(G_objService.DBConnection, ADODB.Connection)
        bOK = False

        If objConn Is Nothing Then
            bOK = True
        Else
            ' State 1 is adStateOpen. ADO combines state bits, so an open connection that is also
            ' executing reports 5; it is treated like a closed one and replaced.
            If objConn.State <> 1 Then
                bOK = True
            End If
        End If

        If bOK = True Then
            '有错误存在，需要重新初始化连接
            objConn = New ADODB.Connection()
            objConn.Provider = "MSDataShape"
            ' The new connection uses the first entry of Sys_ConnString. It is stored in
            ' G_objService only after Open succeeds, so if Open throws, the old connection stays
            ' in place and the error reaches the caller.
            objConn.Open(G_objService.Sys_ConnString(0), "", "", -1)

            G_objService.DBConnection = (objConn)
        End If
    End Sub
#End Region

#Region "系统调试"
    Public Sub G_WriteDebug(ByVal strCaption As String, ByVal strDebug As String)
        Dim path As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "Debug.Sys"
        Dim sw As New System.IO.StreamWriter(path, True)
        sw.WriteLine(Format(Now, "yyyy-MM-dd HH:mm:ss") & "**" & strCaption & ": " & strDebug)
        sw.Close()
    End Sub
#End Region
    Public Sub G_SetSystemSet(ByVal lIndex As Integer, ByVal strCaption As String, ByVal strValue As String, ByVal lType As Integer)
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String

        strSQL = ""
        rsTemp = G_objService.DB_ExecSelectSQL("Select SetValue from SystemSet Where SetIndex=" & lIndex.ToString, False)
        If rsTemp.EOF = False Then
            ' This updates or inserts by SetIndex. An existing row only has SetValue replaced and
            ' keeps its SetDescription; strCaption is used only when a new row is inserted.
            strSQL = "Update SystemSet Set SetValue='" & G_objService.SB_FormatSQLString(strValue) & "' Where SetIndex=" & lIndex.ToString
        Else
            strSQL = "Insert SystemSet(SetIndex,SetDescription,SetValue) Values(" & lIndex.ToString & ",'" & G_objService.SB_FormatSQLString(strCaption) & "','" & G_objService.SB_FormatSQLString(strValue) & "')"
        End If

        If strSQL.Length > 0 Then
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If

    End Sub

#Region "取系统配置值"
    Public Function G_GetSystemSet(ByVal lIndex As Integer) As String
        Dim rsTemp As ADODB.Recordset

        rsTemp = G_objService.DB_ExecSelectSQL("Select SetValue from SystemSet Where SetIndex=" & lIndex.ToString, False)

        If rsTemp.EOF = False Then
            Return G_objService.SB_MyTrim(rsTemp.Fields(0).Value)
        Else
            Return ""
        End If

    End Function
#End Region

#Region "XML 添加属性"
    Public Function XMLAddAttribute(ByVal oXMLRet As XmlDocument, ByVal oRoot As XmlElement, ByVal strName As String, ByVal strValue As String) As Boolean
        Dim objAttr As XmlAttribute
        objAttr = oXMLRet.CreateAttribute(strName)
        objAttr.InnerText = strValue
        oRoot.Attributes.Append(objAttr)

    End Function
#End Region

End Module
