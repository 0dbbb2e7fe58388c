' Reads an XML request body whose DBMethod root holds an OPType number and a Base64-encoded SQL
' text, decodes the SQL through oSvc, runs it on the first configured connection and writes XML
' back. OPType 1 wraps the statement so the new identity value comes back in DBResult/InsertID.
' OPType 2 runs the statement without reading results. Any other value fills a DataSet and streams
' it as XML with inline schema. Exceptions are only logged through Sys_WriteDebug, and the
' response is ended in every case.
Imports System.Xml
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Web
Public Class DBExecSQL
    Inherits System.Web.UI.Page

    Dim oSvc As New CalvoBex.SysServer
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim iOPType As Integer = 0
        Dim strSQL As String = ""

        Try
            Dim xmlInDoc As New XmlDocument()
            ' With no resolver, DTDs or external entities named in the posted body are not
            ' fetched.
            xmlInDoc.XmlResolver = Nothing
            xmlInDoc.Load(Request.InputStream)
            If xmlInDoc.InnerXml.Length > 0 Then
                Dim oRoot As XmlElement
                Dim oNode As XmlNode

                ' If the root element is not DBMethod, oRoot is Nothing and the next line throws;
                ' the outer Catch logs the message.
                oRoot = xmlInDoc.SelectSingleNode("DBMethod")

                oNode = oRoot.SelectSingleNode("OPType")
                If oNode IsNot Nothing Then
                    ' Val reads only a leading number, so "1" selects the insert branch while
                    ' "abc" gives 0 and falls to the query branch.
                    iOPType = Val(oNode.InnerText)
                End If
                oNode = oRoot.SelectSingleNode("SQL")
                If oNode IsNot Nothing Then
                    strSQL = oNode.InnerText
                    If strSQL.Length > 0 Then
                        strSQL = oSvc.SB_Base64Decode(strSQL)
                    End If
                End If
            End If

            '执行查询：
            Dim strConn As String = oSvc.Sys_ConnString(0)
            ' Using disposes the connection even when a command throws part way.
            Using conn As New OleDbConnection(strConn)
            conn.Open()

            Select Case iOPType
                Case 1
                    'Insert:
                    strSQL = "SET NOCOUNT ON;" _
                             & strSQL & ";" _
                             & "SELECT SCOPE_IDENTITY()"
                    ' NOCOUNT suppresses row-count messages, so the reader's first result is the
                    ' single SCOPE_IDENTITY row.
                    Dim cmd As New OleDbCommand(strSQL, conn)
                    Dim oDR As OleDbDataReader
                    oDR = cmd.ExecuteReader()
                    Dim lInsertID As Integer = -1
                    If oDR.Read() = True Then
                        ' If no row comes back, InsertID stays -1; Result is written as "1"
                        ' whenever this point is reached.
                        lInsertID = oSvc.SB_MyVal(oDR.Item(0))
                    End If
                    Dim doc As New XmlDocument
                    Dim e1 As XmlElement = doc.CreateElement("DBResult")

                    Dim et As XmlElement = doc.CreateElement("InsertID")
                    et.InnerText = lInsertID.ToString
                    e1.AppendChild(et)

                    et = doc.CreateElement("Result")
                    et.InnerText = "1"
                    e1.AppendChild(et)

                    doc.AppendChild(e1)

                    Response.Write(doc.InnerXml)
                Case 2
                    'Update
                    '执行查询：
                    strSQL = "SET NOCOUNT ON;" _
                             & strSQL & ";" _
                             & "SELECT SCOPE_IDENTITY()"
                    Dim cmd As New OleDbCommand(strSQL, conn)
                    Dim lResult As Integer
                    ' ExecuteNonQuery runs the whole batch without reading the trailing SELECT,
                    ' and the reply always carries InsertID -1 and Result 1.
                    lResult = cmd.ExecuteNonQuery()

                    Dim doc As New XmlDocument
                    Dim e1 As XmlElement = doc.CreateElement("DBResult")

                    Dim et As XmlElement = doc.CreateElement("InsertID")
                    et.InnerText = "-1"
                    e1.AppendChild(et)

                    et = doc.CreateElement("Result")
                    et.InnerText = "1"
                    e1.AppendChild(et)

                    doc.AppendChild(e1)
                    Response.Write(doc.InnerXml)
                Case Else
                    '执行查询：
                    Dim cmd As New OleDbCommand(strSQL, conn)
                    Dim da As New OleDbDataAdapter
                    da.SelectCommand = cmd
                    Dim ds As New DataSet
                    da.Fill(ds)

                    Dim ostm As New MemoryStream()
                    Dim xtw As New XmlTextWriter(ostm, Encoding.Default)
                    ds.WriteXml(xtw, XmlWriteMode.WriteSchema)

                    ' GetBuffer returns the whole backing array, so Position limits the write to
                    ' the bytes the writer produced.
                    Response.OutputStream.Write(ostm.GetBuffer, 0, ostm.Position)
            End Select

            conn.Close()
            End Using
        Catch ex As Exception
            ' The client gets only what was written before the failure, or an empty body.
            oSvc.Sys_WriteDebug("DBExecSQL-Err", ex.Message)
        End Try
        ' Ending here stops the rest of the page pipeline, so only the XML written above reaches
        ' the client.
        Response.End()
    End Sub

End Class
