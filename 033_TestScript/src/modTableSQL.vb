' Turns table rows into SQL script text that recreates them. GetOneTable reads rows over ADO and
' renders each value as a literal through GetValueSQL, chosen by the ADO field type. MakeOne
' combines GetOneTable output into a delete-then-reinsert script for one form. The returned text
' is not run here.
Imports CalvoBex
Imports Fennoza.AWSysScript
Imports AWSysPrevliges

Module modTableSQL

    ''' <summary>
    ''' Emits one "Insert Into table(cols) Values(vals)" line per selected row, followed by strEnd
    ''' and CRLF; for example, A=1, B='x' gives Insert Into T(A,B) Values(1,'x'). bWithIDCol False
    ''' omits column 0. bDelAll prepends a whole-table Delete. bIdenOnOff wraps everything, the
    ''' delete included, in SET IDENTITY_INSERT ON/OFF and adds a separator line.
    ''' </summary>
    Public Function GetOneTable(bIdenOnOff As Boolean, bDelAll As Boolean, strTable As String, strAttach As String, Optional bWithIDCol As Boolean = True,
                                Optional ByVal cn As ADODB.Connection = Nothing, Optional strEnd As String = "") As String

        Dim lCount As Integer
        Dim lCol01 As Integer
        Dim bIsField As Boolean

        Dim vValue As Object
        Dim strFieldName As String

        Dim rs As ADODB.Recordset

        Dim strReturn As String
        Dim strNewRecord As String
        Dim strFields As String
        Dim strValue As String
        Dim strLeft As String
        Dim strRight As String
        Dim strSQL As String

        strReturn = ""

        strSQL = "Select * From " & strTable

        strSQL = g_objservice.SB_AddSQLString(strSQL, strAttach)

        ' Without a connection argument, the shared service's connection is used.
        If cn Is Nothing Then
            rs = g_objservice.DBConnection.Execute(strSQL)
        Else
            ' Execute方法会返回只读光标，
            ' 如果要对返回的记录执行更新操作，则
            ' 必须做一次完整的查询
            rs = cn.Execute(strSQL)
        End If

        Do While Not rs.EOF
            strLeft = ""
            strRight = ""

            For lCol01 = 0 To rs.Fields.Count - 1
                strFieldName = rs.Fields(lCol01).Name
                If LCase(Right(strFieldName, 2)) = "id" Then
                    If LCase(strFieldName) <> "previligeid" Then
                        bIsField = True
                    Else
                        bIsField = False
                    End If
                Else
                    bIsField = False
                End If
                ' Names and values are appended together, so both lists stay aligned column for
                ' column.
                If lCol01 <> 0 Or bWithIDCol Then

                    strLeft = strLeft & g_objservice.SB_MyTrim(strFieldName) & ","
                    strRight = strRight & g_objservice.SB_MyTrim(GetValueSQL(rs.Fields(lCol01).Type, rs.Fields(lCol01).Value)) & ","
                End If
            Next

            If strLeft <> "" Then
                strLeft = Left(strLeft, Len(strLeft) - 1)
                strLeft = "(" & strLeft & ")"
            End If

            If strRight <> "" Then
                strRight = Left(strRight, Len(strRight) - 1)
                strRight = "(" & strRight & ")"
            End If

            strNewRecord = "Insert Into " & strTable & strLeft & " Values" & strRight & strEnd & vbCrLf

            strReturn = strReturn & strNewRecord
            rs.MoveNext()
        Loop

        If bDelAll Then
            strReturn = strReturn & vbCrLf

            strReturn = "Delete " & strTable & vbCrLf & vbCrLf & strReturn
        End If

        If bIdenOnOff Then
            strReturn = "SET IDENTITY_INSERT " & strTable & " ON" & vbCrLf & strReturn

            strReturn = strReturn & "SET IDENTITY_INSERT " & strTable & " OFF" & vbCrLf
            GetOneTable = strReturn & "/* *********************************************************** */" & vbCrLf
        Else
            GetOneTable = strReturn
        End If

    End Function

    ''' <summary>
    ''' Maps ADO DataTypeEnum codes to literals. Numeric types 2, 3 and 6 go through Val, and
    ''' character types are quoted via SB_FormatSQLString. Timestamps (135) are quoted, with null
    ''' becoming '1900-01-01', and types 131 and 5 are concatenated as they are. Any other type
    ''' shows a message box and yields an empty string.
    ''' </summary>
    Public Function GetValueSQL(lFieldType As Integer, vValue As Object) As String
        Dim strReturn As String

        Dim strNewValue As String

        strNewValue = ""
        Select Case lFieldType
            Case 6  '钱的特例
                strNewValue = Val(g_objservice.SB_MyTrim(vValue)) & ""
            Case 129, 202, 130 '字符串类型，应该增加'
                strNewValue = "'" & g_objservice.SB_FormatSQLString(g_objservice.SB_MyTrim(vValue)) & "'"
            Case 200, 201 '字符串类型，应该增加'
                strNewValue = "'" & g_objservice.SB_FormatSQLString(g_objservice.SB_MyTrim(vValue)) & "'"
            Case 3  '数值，有数值时，不加上''
                strNewValue = Val(g_objservice.SB_MyTrim(vValue)) & ""
            Case 2
                strNewValue = Val(g_objservice.SB_MyTrim(vValue)) & ""
            Case 135
                If Not vValue Is Nothing And Not IsDBNull(vValue) Then
                    strNewValue = "'" & g_objservice.SB_CvtStrToDateTime(vValue, 0) & "'"
                Else
                    strNewValue = "'1900-01-01'"
                End If
            Case 131 '浮点
                strNewValue = vValue & ""
            Case 5 '浮点4位
                strNewValue = vValue & ""
            Case 201, 203
                strNewValue = "'" & g_objservice.SB_FormatSQLString(g_objservice.SB_MyTrim(vValue)) & "'"
            Case Else
                MsgBox("Can Not Find The FieldType!")
        End Select
        GetValueSQL = strNewValue
    End Function

    ''' <summary>
    ''' Deletes form lFormIndex from SysFormList and SysListDetail, then reinserts its current rows,
    ''' omitting SysListDetail's first column, so running the script replaces the rows rather than
    ''' duplicating them.
    ''' </summary>
    Public Function MakeOne(lFormIndex As Integer, Optional ByVal cn As ADODB.Connection = Nothing) As String
        Dim strReturn As String
        Dim strAttach As String

        strReturn = "Delete SysFormList Where FormListIndex=" & lFormIndex & vbCrLf

        strReturn = strReturn & "Delete SysListDetail Where FormListIndex=" & lFormIndex & vbCrLf
        strReturn = strReturn & vbCrLf

        strAttach = " And FormListIndex=" & lFormIndex
        strReturn = strReturn & GetOneTable(False, False, "SysFormList", strAttach, True, cn)

        strAttach = " And FormListIndex=" & lFormIndex
        strReturn = strReturn & GetOneTable(False, False, "SysListDetail", strAttach, False, cn)

        MakeOne = strReturn

    End Function

End Module
