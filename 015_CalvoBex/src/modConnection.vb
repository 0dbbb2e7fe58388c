' Provides the debug log, configuration lookup and database connection opening used by the other
' modules. SubGetConnNet takes its default connection string from SysDB_ConnString, which reads
' DB.Config through SysDB_ConfigString. Failures at each step are written to Debug.Sys through
' G_WriteDebug.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Xml
Module modConnection

#Region "≤‚ ‘"
	''' <summary>
	''' Appends one timestamped line to Debug.Sys in the application base directory, with caption
	''' and text joined by ": ", and opens and closes the file on each call.
	''' </summary>
	Public Sub G_WriteDebug(ByVal strCaption As String, ByVal strDebug As String)
        Dim MyLog As System.IO.StreamWriter
        Dim gstrDebugFile As String
        gstrDebugFile = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString + "Debug.Sys"
        MyLog = New System.IO.StreamWriter(gstrDebugFile, True)
        MyLog.WriteLine(Format(Now, "yyyy-MM-dd HH:mm:ss") & "**" & strCaption + ": " + strDebug)
        MyLog.Close()
    End Sub
#End Region


#Region "连接串"

    ''' <summary>
    ''' 获取连接串内容
    ''' </summary>
    ''' <param name="lType">连接串类型 0:默认连接串 100:Net连接串 其他:对应编号的扩展连接串</param>
    ''' <returns>连接串</returns>
    ''' <remarks></remarks>
    Public Function SysDB_ConnString(ByVal lType As Integer) As String
        SysDB_ConnString = ""
        ' 100 selects ConnStringNet and 0 selects ConnString; any other number n selects
        ' ConnString followed by n, e.g. 3 gives ConnString3.
        If lType = 100 Then
            SysDB_ConnString = SysDB_ConfigString("ConnStringNet")
        ElseIf lType = 0 Then
            SysDB_ConnString = SysDB_ConfigString("ConnString")
        Else
            SysDB_ConnString = SysDB_ConfigString("ConnString" + lType.ToString)
        End If
    End Function

    ''' <summary>
    ''' 获取XML中的设定值
    ''' </summary>
    ''' <param name="strKey">所查询的KEY值</param>
    ''' <returns>返回KEY对应的EXTEXT值</returns>
    ''' <remarks></remarks>
    Public Function SysDB_ConfigString(ByVal strKey As String) As String
        Dim xmlNode As XmlNode
        Dim xmlFather As XmlNode
        Dim rText As String
        Dim xml As XmlDocument = New XmlDocument
        ' Any error, such as a missing or malformed DB.Config, jumps to L0, which logs it and
        ' returns an empty string. A missing SystemConfig root or key element also yields an empty
        ' string.
        On Error GoTo L0
        Dim strConfigFile As String
        strConfigFile = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString + "DB.Config"
        xml.Load(strConfigFile)
        rText = ""
        xmlFather = xml.SelectSingleNode("SystemConfig")
        If Not xmlFather Is Nothing Then
            xmlNode = xmlFather.SelectSingleNode(strKey)
            If Not xmlNode Is Nothing Then
                rText = xmlNode.InnerText
            End If
        End If
        ' Returning here keeps the normal path from falling into the error handler below.
        Return rText
L0:
        G_WriteDebug("SysDB_ConfigString", ErrorToString)
        Return ""
    End Function
#End Region

    ''' <summary>
    ''' 获取客户端连接
    ''' </summary>
    ''' <param name="strConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function SubGetConnNet(ByVal strConn As String) As SqlConnection
        '====获取客户端连接====
        Dim objConn As New SqlClient.SqlConnection
        Try
            ' An empty argument uses the configured type-100 string. Any failure to open is logged
            ' and returns Nothing, so callers must check for it.
            If strConn.Length = 0 Then
                objConn.ConnectionString = SysDB_ConnString(100)
            Else
                objConn.ConnectionString = strConn
            End If
            objConn.Open()
            Return objConn
        Catch ex As Exception
            G_WriteDebug("SubGetConnNet", ex.Message)
            Return Nothing
        End Try
    End Function
End Module
