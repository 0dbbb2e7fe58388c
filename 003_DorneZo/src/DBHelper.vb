' Runs SQL text against SQL Server through shared static helpers. The connection string is read
' from DB.Config by getConfigString when the class is first used, so a missing file surfaces on
' that first call. Each Execute method opens its own connection through getConnection and closes
' it through Using. ExecuteGetDataRow builds on ExecuteGetDatatable, and every failure is rethrown
' to the caller.
Imports System.Data.SqlClient
Imports System.Xml

''' <summary>
''' Data Access Helper
''' </summary>
Public Class DBHelper

    ''' <summary>
    ''' Every connection this class opens uses this string: DB.Config's ConnStringNet, read through getConfigString.
    ''' </summary>
    Private Shared cnnStr As String = getConfigString("ConnStringNet")

#Region " Static Public Function "

    ''' <summary>
    ''' Loads DB.Config from the application base directory and returns the inner text of the
    ''' element named strKey directly under the SystemConfig root. It returns an empty string when
    ''' the root or the key is absent, while load or parse errors propagate.
    ''' </summary>
    Public Shared Function getConfigString(ByVal strKey As String) As String

        Dim doc As XmlDocument = New XmlDocument()
        ' With no resolver, external resources referenced by the file are not fetched during Load.
        doc.XmlResolver = Nothing
        Dim strValue As String = ""

        Try
            Dim strPath As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString() + "DB.Config"
            doc.Load(strPath)
            '获取根节点  
            Dim root As XmlNode = doc.SelectSingleNode("SystemConfig")
            If Not root Is Nothing Then
                '获取根节点下所有子节点  
                Dim node As XmlNode = root.SelectSingleNode(strKey)
                If Not node Is Nothing Then
                    strValue = node.InnerText
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return strValue
    End Function

    ''' <summary>
    ''' Hands back an already opened connection, so the caller owns it and must dispose it, as each
    ''' Execute method does with Using.
    ''' </summary>
    Public Shared Function getConnection() As SqlConnection

        Dim conn As New SqlConnection(cnnStr)
        Try
            conn.Open()
            Return conn
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Shared Function ExecuteNonQuery(ByVal strSQL As String) As Integer

        Using conn As SqlConnection = getConnection()
            Dim cmd As New SqlCommand(strSQL, conn)
            Try
                ' The result is the affected-row count reported by the server for the batch.
                Return cmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            Finally
                cmd.Dispose()
            End Try
        End Using

    End Function

    Public Shared Function ExecuteGetDatatable(ByVal strSQL As String) As DataTable

        Using conn As SqlConnection = getConnection()
            Dim sqlCommand As New SqlCommand(strSQL, conn)
            Dim sqlAdapter As New SqlDataAdapter(sqlCommand)
            Dim dataSet As New DataSet

            Try
                sqlAdapter.Fill(dataSet)
                ' Only the first result set is returned; a statement that produces no result set
                ' leaves Tables empty, and indexing it throws.
                Return dataSet.Tables(0)
            Catch ex As Exception
                Throw ex
            Finally
                dataSet.Dispose()
                sqlAdapter.Dispose()
                sqlCommand.Dispose()
            End Try
        End Using

    End Function

    Public Shared Function ExecuteGetID(ByVal strSQL As String) As Object

        Using conn As SqlConnection = getConnection()
            ' The INSERT itself returns no rows, so ExecuteScalar reads the identity from this
            ' SELECT. It is DBNull when no identity value was generated in this batch.
            strSQL += ";SELECT SCOPE_IDENTITY()"
            Dim cmd As New SqlCommand(strSQL, conn)
            Try
                Return cmd.ExecuteScalar()
            Catch ex As Exception
                Throw ex
            Finally
                cmd.Dispose()
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns the first row of the query's first result set, or Nothing when that set has no rows.
    ''' </summary>
    Public Shared Function ExecuteGetDataRow(ByVal strSQL As String) As DataRow

        Dim dt As New DataTable
        dt = ExecuteGetDatatable(strSQL)
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)
        Else
            Return Nothing
        End If

    End Function

#End Region


End Class
