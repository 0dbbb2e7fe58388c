Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

''' <summary>
''' SQL with ? markers whose values travel as command parameters (bound in order) on the
''' service's own connection; used by the MMS outbound classes for the SQL they write, and by 025's B2CExpress.
''' </summary>
Public Module modParaSQL
    Public Function SubParaSQL(ByVal G_objService As SysServer, ByVal strSQL As String, ByVal ParamArray oValues() As Object) As ADODB.Recordset
        Dim cmdTemp As New ADODB.Command
        cmdTemp.ActiveConnection = G_objService.DBConnection
        cmdTemp.CommandText = strSQL
        For Each oValue As Object In oValues
            cmdTemp.Parameters.Append(cmdTemp.CreateParameter("", ADODB.DataTypeEnum.adEmpty, ADODB.ParameterDirectionEnum.adParamInput, 0, oValue))
        Next
        Return cmdTemp.Execute()
    End Function

    '执行更新/删除,失败返回False
    Friend Function SubParaExec(ByVal G_objService As SysServer, ByVal strSQL As String, ByVal ParamArray oValues() As Object) As Boolean
        Try
            SubParaSQL(G_objService, strSQL, oValues)
            Return True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SubParaExec", ex.Message & " " & strSQL)
            Return False
        End Try
    End Function

    '新增记录并返回新编号,失败返回-1
    Friend Function SubParaInsertID(ByVal G_objService As SysServer, ByVal strSQL As String, ByVal ParamArray oValues() As Object) As Integer
        Try
            Dim rs As ADODB.Recordset = SubParaSQL(G_objService, "SET NOCOUNT ON;" & strSQL & ";SELECT SCOPE_IDENTITY() AS NewID;", oValues)
            If rs.EOF Then Return -1
            Return G_objService.SB_MyVal(rs.Fields("NewID").Value)
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SubParaInsertID", ex.Message & " " & strSQL)
            Return -1
        End Try
    End Function
End Module
