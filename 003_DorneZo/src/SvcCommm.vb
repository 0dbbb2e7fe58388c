' Turns a DataTable into a typed list by serializing it to JSON and deserializing that JSON into
' TResult items with Newtonsoft.Json.
Imports System
Imports System.Collections.Generic


Imports CalvoBex

Imports Newtonsoft.Json
Imports LanleTec




Public Class SvcCommm

    Public Shared Function ConvertDataTableToList(Of TResult)(ByVal G_objService As SysServer, ByVal dataSource As DataTable) As List(Of TResult)
        If dataSource Is Nothing Then
            Return New List(Of TResult)
        End If

        ' 将DataTable序列化成Json字串
        Dim strJsonDatas As String = JsonConvert.SerializeObject(dataSource)

        ' Json数据反序列化成类
        Try
            Dim jsonSetting As JsonSerializerSettings = New JsonSerializerSettings()
            ' Null cells are skipped, so matching TResult members keep their defaults.
            jsonSetting.NullValueHandling = NullValueHandling.Ignore

            Return JsonConvert.DeserializeObject(Of List(Of TResult))(strJsonDatas, jsonSetting)
        Catch ex As Exception
            ' Failure yields an empty list, as a Nothing table does.
            Return New List(Of TResult)
        End Try
    End Function

End Class
