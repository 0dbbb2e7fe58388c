' Builds SQL text for privilege data: three functions assemble INSERT statements for query-SQL,
' status-set and control rows, and two read a privilege's detail rows for one form and turn them
' into either a comma-separated status list or a WHERE fragment. Every function takes the
' SysServer instance, which supplies quoting through SB_FormatSQLString, trimming and number
' parsing, and the connection for the two readers. Numeric arguments are concatenated unquoted,
' while string arguments pass through SB_FormatSQLString inside single quotes. The functions keep
' no state between calls, and the caller runs the returned text itself.
Option Explicit On

Imports ADODB
Imports CalvoBex

Module modMakeSQL
    ''' <summary>
    ''' Column list and value list are built in the same order, FormListIndex before PreviligeID, so
    ''' a new column needs its value at the matching position; e.g. lFormIdx 3 and lPrvID 12 give
    ''' Values(3,12,'...','...').
    ''' </summary>
    Function GetPrvQryInsertSQL(G_objService As SysServer, lPrvID As Integer, lFormIdx As Integer, strSQLString As String, strSQLDesc As String) As String
        GetPrvQryInsertSQL = "Insert Into SysPreviligeQrySQL ("
        GetPrvQryInsertSQL = GetPrvQryInsertSQL & "FormListIndex,"       'Byte
        GetPrvQryInsertSQL = GetPrvQryInsertSQL & "PreviligeID,"       'Integer
        GetPrvQryInsertSQL = GetPrvQryInsertSQL & "SQLString,"
        GetPrvQryInsertSQL = GetPrvQryInsertSQL & "SQLDesc"
        GetPrvQryInsertSQL = GetPrvQryInsertSQL & ") Values("
        GetPrvQryInsertSQL = GetPrvQryInsertSQL & lFormIdx & ","
        GetPrvQryInsertSQL = GetPrvQryInsertSQL & lPrvID & ","
        GetPrvQryInsertSQL = GetPrvQryInsertSQL & "'" & G_objService.SB_FormatSQLString(strSQLString) & "',"
        GetPrvQryInsertSQL = GetPrvQryInsertSQL & "'" & G_objService.SB_FormatSQLString(strSQLDesc) & "'"
        GetPrvQryInsertSQL = GetPrvQryInsertSQL & ")"
    End Function


    ''' <summary>
    ''' strSQLString is stored in the PrvAllItems column, and lFormOP is written last, unquoted,
    ''' into PrvFormOpType.
    ''' </summary>
    Function GetInsertSQLStatusSet(G_objService As SysServer, lPrvID As Integer, lFormIdx As Integer, strSQLString As String, lFormOP As Integer, strPrvStatusDesc As String) As String
        GetInsertSQLStatusSet = "Insert Into SysPrvStatusSet ("
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & "PreviligeID,"       'Integer
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & "FormListIndex,"       'Byte
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & "PrvAllItems,"     'String
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & "PrvStatusDesc,"     'String
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & "PrvFormOpType"
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & ") Values("
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & lPrvID & ","
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & lFormIdx & ","
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & "'" & G_objService.SB_FormatSQLString(strSQLString) & "',"
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & "'" & G_objService.SB_FormatSQLString(strPrvStatusDesc) & "',"
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & lFormOP & ""
        GetInsertSQLStatusSet = GetInsertSQLStatusSet & ")"
    End Function

    ''' <summary>
    ''' Same pattern for a control row: name and description are formatted and quoted, while the
    ''' lock type goes in as a bare number between them.
    ''' </summary>
    Function GetInsertSQLControl(G_objService As SysServer, lPreviligeID As Integer, lFormListIndex As Integer, strControlName As String, lLockType As Integer, strControlDesc As String) As String
        GetInsertSQLControl = "Insert Into SysPrvControl ("
        GetInsertSQLControl = GetInsertSQLControl & "PreviligeID,"         'Integer
        GetInsertSQLControl = GetInsertSQLControl & "FormListIndex,"     'Byte
        GetInsertSQLControl = GetInsertSQLControl & "ControlName,"     'String
        GetInsertSQLControl = GetInsertSQLControl & "LockType,"
        GetInsertSQLControl = GetInsertSQLControl & "ControlDesc"     'String
        GetInsertSQLControl = GetInsertSQLControl & ") Values("
        GetInsertSQLControl = GetInsertSQLControl & lPreviligeID & ","
        GetInsertSQLControl = GetInsertSQLControl & lFormListIndex & ","
        GetInsertSQLControl = GetInsertSQLControl & "'" & G_objService.SB_FormatSQLString(strControlName) & "',"
        GetInsertSQLControl = GetInsertSQLControl & lLockType & ","
        GetInsertSQLControl = GetInsertSQLControl & "'" & G_objService.SB_FormatSQLString(strControlDesc) & "'"
        GetInsertSQLControl = GetInsertSQLControl & ")"
    End Function


    Function MakeToPrvStatusSet(G_objService As SysServer, lFormIdx As Integer, lPreviligeID As Integer) As String
        Dim strSQLString As String
        Dim strSQLArray() As String
        Dim strSQLFieldDesc As String
        MakeToPrvStatusSet = ""
        ' Joins each status detail to its SysDBField row by DBFieldIndex to get field name and
        ' data type; the IDs are integers, so they are concatenated without quotes.
        strSQLString = "Select OperatorType,MyValue,SysDBField.TableName,SysDBField.FieldName,SysDBField.DataType From SysPrvStatusDetail,SysDBField"
        strSQLString = strSQLString & " Where SysPrvStatusDetail.DBFieldIndex = SysDBField.DBFieldIndex"
        strSQLString = strSQLString & " And (PreviligeID=" & lPreviligeID & " And FormListIndex=" & lFormIdx & ")"
        Dim rds As Recordset = G_objService.DBConnection.Execute(strSQLString)
        Do While Not rds.EOF
            ' Each row contributes three comma-terminated tokens (field name, operator code,
            ' value), so the result reads FieldName,Op,Value,FieldName,Op,Value.
            MakeToPrvStatusSet = MakeToPrvStatusSet & G_objService.SB_MyTrim(rds.Fields("FieldName").Value) & ","
            ' DataType 1, 3 and 4 shift the operator code by 100 while 0, 2 and 5 keep it, keeping
            ' the two groups' codes apart; e.g. OperatorType 1 on a DataType 1 field is written as
            ' 101.
            Select Case G_objService.SB_MyVal(rds.Fields("DataType").Value)
                Case 0 '文本和数值只有=或<>2种
                    MakeToPrvStatusSet = MakeToPrvStatusSet & G_objService.SB_MyTrim(rds.Fields("OperatorType").Value) & ","
                Case 1 'like 
                    MakeToPrvStatusSet = MakeToPrvStatusSet & G_objService.SB_MyTrim(rds.Fields("OperatorType").Value + 100) & ","
                Case 2 '文本和数值只有=或<>2种
                    MakeToPrvStatusSet = MakeToPrvStatusSet & G_objService.SB_MyTrim(rds.Fields("OperatorType").Value) & ","
                Case 3
                    MakeToPrvStatusSet = MakeToPrvStatusSet & G_objService.SB_MyTrim(rds.Fields("OperatorType").Value + 100) & ","
                Case 4

                    MakeToPrvStatusSet = MakeToPrvStatusSet & G_objService.SB_MyTrim(rds.Fields("OperatorType").Value + 100) & ","
                Case 5
                    MakeToPrvStatusSet = MakeToPrvStatusSet & G_objService.SB_MyTrim(rds.Fields("OperatorType").Value) & ","
            End Select
            MakeToPrvStatusSet = MakeToPrvStatusSet & G_objService.SB_MyTrim(rds.Fields("MyValue").Value) & ","
            rds.MoveNext()
        Loop
        rds.Close()

        ' Drops the trailing comma after the last value; with no rows the result stays empty.
        ' Example: one row Status, DataType 1, OperatorType 1, value A yields Status,101,A.
        If Len(MakeToPrvStatusSet) > 0 Then
            MakeToPrvStatusSet = Left(MakeToPrvStatusSet, Len(MakeToPrvStatusSet) - 1)
        End If
    End Function

    Function MakeToQrySQL(G_objService As SysServer, lFormIdx As Integer, lPreviligeID As Integer) As String
        Dim strSQLString As String
        Dim iii As Integer
        Dim iLastIndex As Integer
        Dim strFieldDesc As String
        Dim strOperator As String
        Dim lOperatorType As Double
        ' Per condition, column 0 holds the RelationType and later the AND/OR connector, 1 an
        ' opening parenthesis, 2 the condition text, 3 a closing parenthesis; rows 0 to 50 allow
        ' up to 51 conditions.
        Dim strSQLArray(50, 4) As String
        Dim strGroupSp As String
        Dim rds As Recordset

        iLastIndex = 0
        ' Ordering by DBFieldIndex fixes the order of the conditions and therefore where the
        ' parentheses below fall.
        strSQLString = "Select RelationType,PrvDetailID,Language1,OperatorType,MyValue,SysDBField.TableName,SysDBField.FieldName,SysDBField.DataType From SysPreviligeDetail,SysDBField"
        strSQLString = strSQLString & " Where SysDBField.DBFieldIndex = SysPreviligeDetail.DBFieldIndex"
        strSQLString = strSQLString & " And (PreviligeID=" & lPreviligeID & " And FormListIndex=" & lFormIdx & ") Order By SysPreviligeDetail.DBFieldIndex"
        rds = G_objService.DBConnection.Execute(strSQLString)
        Do While Not rds.EOF
            strFieldDesc = G_objService.SB_MyTrim(rds.Fields("TableName").Value) & "." & G_objService.SB_MyTrim(rds.Fields("FieldName").Value)
            ' The operator text comes from DB_ConstConvert for OperatorType and sits between the
            ' qualified field name and the value.
            strFieldDesc = strFieldDesc & " " & G_objService.DB_ConstConvert(True, 7, CInt(Val(G_objService.SB_MyTrim(rds.Fields("OperatorType").Value))))
            ' OperatorType 1 adds % to quoted text values of DataType 1 and 2, giving a pattern
            ' such as 'ABC%'.
            If Val(G_objService.SB_MyTrim(rds.Fields("OperatorType").Value)) = CDbl(1) Then
                strOperator = "%"
            Else
                strOperator = ""
            End If
            ' DataType 0, 3 and 5 insert the value unquoted as stored, so it must already be valid
            ' SQL; 1, 2 and 4 format and quote it, and only 1 and 2 take the % suffix.
            Select Case Val(G_objService.SB_MyTrim(rds.Fields("DataType").Value))
                Case CDbl(0) '只有=或<>2种
                    strFieldDesc = strFieldDesc & " " & G_objService.SB_MyTrim(rds.Fields("MyValue").Value)
                Case CDbl(1) 'Like
                    strFieldDesc = strFieldDesc & " '" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(rds.Fields("MyValue").Value)) & strOperator & "'"
                Case 2 '文本和数值只有=或<>2种
                    strFieldDesc = strFieldDesc & " '" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(rds.Fields("MyValue").Value)) & strOperator & "'"
                Case 3 'between
                    strFieldDesc = strFieldDesc & " " & G_objService.SB_MyTrim(rds.Fields("MyValue").Value)
                Case 4 'in

                    strFieldDesc = strFieldDesc & " '" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(rds.Fields("MyValue").Value)) & "'"
                Case 5 'int
                    strFieldDesc = strFieldDesc & " " & G_objService.SB_MyTrim(rds.Fields("MyValue").Value)
            End Select
            strSQLArray(iLastIndex, 0) = G_objService.SB_MyVal(rds.Fields("RelationType").Value)
            strSQLArray(iLastIndex, 2) = strFieldDesc

            rds.MoveNext()
            iLastIndex = iLastIndex + 1
        Loop
        rds.Close()
        If iLastIndex > 0 Then
            ' The first condition takes no connector, so its RelationType is blanked; Val of an
            ' empty string is 0, so it counts as AND below.
            strSQLArray(0, 0) = ""
        End If

        ' RelationType 1 joins a condition with OR, and each OR run is wrapped together with the
        ' condition before it. For A,B,C,D with relations -,0,1,0: at 2 an OR follows an AND, so (
        ' goes before B, and the next row is AND, so ) goes after C, giving A AND (B OR C) AND D.
        For iii = 1 To iLastIndex - 1
            If iii = 1 Then
                If Val(strSQLArray(iii, 0)) = 1 Then
                    strSQLArray(0, 1) = "("  '左括号
                End If
            Else
                If Val(strSQLArray(iii, 0)) = 1 Then
                    If Val(strSQLArray(iii - 1, 0)) = 0 Then
                        strSQLArray(iii - 1, 1) = "("  '左括号
                    End If
                End If
            End If
            If Val(strSQLArray(iii, 0)) = CDbl(1) Then
                If ((iii + 1) < iLastIndex) Then
                    If (Val(strSQLArray(iii + 1, 0)) = CDbl(0)) Then
                        strSQLArray(iii, 3) = ")"   '右括号
                    End If
                End If
            End If

            ' An OR run reaching the last condition is closed here, since no following AND row
            ' triggers the closing above.
            If iii = (iLastIndex - 1) Then
                If Val(strSQLArray(iii, 0)) = CDbl(1) Then
                    strSQLArray(iii, 3) = ")"   '右括号
                End If
            End If
        Next

        ' Relation codes become connector text only after the parentheses are placed, because the
        ' loop above reads them as numbers; values below 1 become AND, others OR.
        For iii = 1 To iLastIndex - 1
            If Val(strSQLArray(iii, 0)) < CDbl(1) Then
                strSQLArray(iii, 0) = " AND "    'And or or
            Else
                strSQLArray(iii, 0) = " OR "    'And or or
            End If
        Next

        strGroupSp = ""
        For iii = 0 To iLastIndex - 1
            strGroupSp = strGroupSp & strSQLArray(iii, 0) & strSQLArray(iii, 1) & strSQLArray(iii, 2) & strSQLArray(iii, 3)
        Next
        MakeToQrySQL = strGroupSp
        ' With no rows the result is empty; otherwise the group is prefixed with And and
        ' parenthesised so it can be appended to an existing WHERE clause.
        If Len(strGroupSp) > 0 Then
            MakeToQrySQL = " And (" & strGroupSp & ")"
        End If
    End Function
End Module
