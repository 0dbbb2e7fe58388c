' Generates the next code for a table column by reading its current maximum and passing it to
' FC_AddStringCount with 1. FC_GetChildCode narrows the search to codes one two-character level
' below a parent code.
Option Explicit On
Option Strict Off
Imports System.Data.SqlClient
Module modDBCommon

    ''' <summary>
    ''' 获取下一个序号
    ''' </summary>
    ''' <param name="strAttachSQL">附加语句</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FC_GetNextIndex(ByRef G_Connection As SqlConnection, ByVal TableName As String, ByVal Field As String, Optional ByVal strAttachSQL As String = "", Optional ByVal strNonDef As String = "") As String
        '==获取下一个序号==
        Dim rsTmp As DataSet
        Dim strSQL As String = ""
        If Not DBSys_IsDBConnectNet(G_Connection) Then Return ""
        Try
            ' TableName and Field are placed into the SQL text as is, so they must be valid
            ' identifiers; strAttachSQL is merged in by FC_AddSQLString.
            strSQL = "Select Max(" & Field & ") As MaxField " _
                   & " From " & TableName
            If strAttachSQL <> "" Then
                strSQL = FC_AddSQLString(strSQL, strAttachSQL)
            End If

            rsTmp = DBSys_ExecSelectSQLNet(G_Connection, strSQL, "")
            If rsTmp.Tables.Count > 0 Then
                If rsTmp.Tables(0).Rows.Count > 0 Then
                    Dim TMax
                    TMax = rsTmp.Tables(0).Rows(0).Item(0)
                    If Not IsDBNull(TMax) Then
                        Return FC_AddStringCount(DBCvt_MyTrim(TMax), 1)
                    End If
                End If
            End If
            ' No rows or a Null maximum gives "0001" or the caller's strNonDef. No connection or
            ' an error gives an empty string instead.
            If strNonDef.Length = 0 Then
                Return "0001"
            Else
                Return strNonDef
            End If
        Catch ex As Exception
            G_WriteDebug("FC_GetNextIndex", ex.Message & "------" & strSQL)
            Return ""
        End Try
    End Function

    Public Function FC_GetChildCode(ByRef G_Connection As SqlConnection, ByVal lMTType As SysConst.MaintainTypeConstants, ByVal strFatherNo As String, ByVal strAttachSQL As String) As String


        Dim rsTmp As DataSet
        Dim strSQL As String = ""
        If Not DBSys_IsDBConnectNet(G_Connection) Then Return ""
        ' Searches codes that start with the parent and are exactly two characters longer. For
        ' parent A01 the query uses LIKE 'A01%' and Len = 5, and an empty result returns A0101.
        ' Quotes in the parent are doubled.
        strSQL = "Select Max(" & MTSvc_GetMaintainFieldName(lMTType, 1, 0) & ") As MaxField " _
              & " From " & MTSvc_GetMaintainFieldName(lMTType, 0, 0) _
              & " Where " & MTSvc_GetMaintainFieldName(lMTType, 1, 0) & " Like '" & strFatherNo.Replace("'", "''") & "%'" _
              & " And Len(" & MTSvc_GetMaintainFieldName(lMTType, 1, 0) & ") = " & (strFatherNo.Length + "01".Length)

        ' Unlike FC_GetNextIndex this method has no Try, so query errors reach the caller.
        strSQL = FC_AddSQLString(strSQL, strAttachSQL)

        rsTmp = DBSys_ExecSelectSQLNet(G_Connection, strSQL, "")
        If rsTmp.Tables.Count > 0 Then
            If rsTmp.Tables(0).Rows.Count > 0 Then
                Dim TMax
                TMax = rsTmp.Tables(0).Rows(0).Item(0)
                If Not IsDBNull(TMax) Then
                    Return FC_AddStringCount(DBCvt_MyTrim(TMax), 1)
                End If
            End If
        End If
        Return strFatherNo & "01"
    End Function

End Module
