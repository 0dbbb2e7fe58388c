' Builds the text of SQL INSERT statements for two tables and returns it without running it. One
' statement adds a header row to MsgMessage with the message text, validity dates and flags, and
' the other adds a row to MsgToPerson for one recipient. The recipient statement needs a MessageID
' value, so the caller can only build it once it holds that ID. Text values pass through
' FC_FormatSQLString and are wrapped in single quotes, while numbers and 0/1 flags are appended
' bare.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Module modMSG
	
    ''' <summary>
    ''' Column names and values are appended in two separate runs, so the Nth name pairs with the
    ''' Nth value; adding or moving a column means editing both runs at the same position. Optional
    ''' IDs default to -1 and DepartmentNo to an empty quoted string, so omitted arguments still
    ''' give a complete 24-value statement.
    ''' </summary>
    Public Function GetInsertSQLMsgMessage(ByVal oUserData As modUserData.SysUserData, ByVal lMsgType As Integer, ByVal strSubstract As String, ByVal strContent As String, ByVal lLevelCount As Integer, ByVal dtValidToDate As Date, ByVal strMsgNote As String, ByVal strHTMLLink As String, ByVal bValidFlag As Boolean, ByVal bAutoDelFlag As Boolean, ByVal lStatus As Integer, Optional ByVal strDepartmentNo As String = "", Optional ByVal lMainID As Integer = -1, Optional ByVal lSubID As Integer = -1, Optional ByVal lOut1ID As Integer = -1, Optional ByVal lOut2ID As Integer = -1, Optional ByVal lOut3ID As Integer = -1, Optional ByVal lOut4ID As Integer = -1, Optional ByVal lOut5ID As Integer = -1) As String
        Dim lValidFlag As Integer
        Dim lAutoDelFlag As Integer
        Dim strRtn As String ''初始化输出信息

        '对输入参数进行整理和讨论
        If bValidFlag Then
            lValidFlag = 1
        Else
            lValidFlag = 0
        End If

        If bAutoDelFlag Then
            lAutoDelFlag = 1
        Else
            lAutoDelFlag = 0
        End If

        ''插入的SQL语句内容赋值
        strRtn = "Insert Into MsgMessage ("

        strRtn = strRtn & "MakingPersonNo,"
        strRtn = strRtn & "MakingDate,"
        strRtn = strRtn & "LatestPersonNo,"
        strRtn = strRtn & "LatestDate,"
        strRtn = strRtn & "Substract,"
        strRtn = strRtn & "Content,"
        strRtn = strRtn & "LevelCount,"
        strRtn = strRtn & "MessageType,"
        strRtn = strRtn & "ValidFromDate,"
        strRtn = strRtn & "ValidToDate,"
        strRtn = strRtn & "MsgNote,"
        strRtn = strRtn & "HTMLLink,"
        strRtn = strRtn & "RegistName,"
        strRtn = strRtn & "ValidFlag,"
        strRtn = strRtn & "AutoDelFlag,"
        strRtn = strRtn & "MSGStatus,"
        strRtn = strRtn & "DepartmentNo,"
        strRtn = strRtn & "MainID,"
        strRtn = strRtn & "SubID,"
        strRtn = strRtn & "Out1ID,"
        strRtn = strRtn & "Out2ID,"
        strRtn = strRtn & "Out3ID,"
        strRtn = strRtn & "Out4ID,"
        strRtn = strRtn & "Out5ID"
        strRtn = strRtn & ") Values("

        ' Creator and last editor both come from parameter 101 of the user data. The two
        ' timestamps come from separate Now calls, so MakingDate and LatestDate can differ by a
        ' second if the clock ticks between them.
        strRtn = strRtn & "'" & LGFC_GetParaStr(oUserData, 101) & "',"      ''MakingPersonNo
        strRtn = strRtn & "'" & VB.Format(VB.Now, "yyyy-MM-dd HH:mm:ss") & "'," ''MakingDate,
        strRtn = strRtn & "'" & LGFC_GetParaStr(oUserData, 101) & "'," ''LatestPersonNo,'"
        strRtn = strRtn & "'" & VB.Format(VB.Now, "yyyy-MM-dd HH:mm:ss") & "'," ''LatestDate,"
        strRtn = strRtn & "'" & FC_FormatSQLString(strSubstract) & "',"      ''Substract'
        strRtn = strRtn & "'" & FC_FormatSQLString(strContent) & "',"      ''Content,"
        strRtn = strRtn & lLevelCount & "," ''LevelCount,"
        strRtn = strRtn & lMsgType & "," ''MessageType,"
        ' ValidFromDate is the fixed literal 1900-01-01 for every message, so only the end of the
        ' validity window comes from the caller.
        strRtn = strRtn & "'1900-01-01'," ''ValidFromDate,"
        strRtn = strRtn & "'" & VB.Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "'," ''ValidToDate,"
        strRtn = strRtn & "'" & FC_FormatSQLString(strMsgNote) & "',"      ''MsgNote'
        strRtn = strRtn & "'" & FC_FormatSQLString(strHTMLLink) & "',"      ''HTMLLink'
        strRtn = strRtn & "'',"      ''RegistName'
        strRtn = strRtn & lValidFlag & "," ''ValidFlag,"
        strRtn = strRtn & lAutoDelFlag & "," ''AutoDelFlag,"
        strRtn = strRtn & lStatus & "," ''Status,"
        strRtn = strRtn & "'" & FC_FormatSQLString(strDepartmentNo) & "'," ''DepartmentNo
        strRtn = strRtn & lMainID & "," ''MainID,"
        strRtn = strRtn & lSubID & "," ''SubID,"
        strRtn = strRtn & lOut1ID & "," ''Out1ID,"
        strRtn = strRtn & lOut2ID & "," ''Out2ID,"
        strRtn = strRtn & lOut3ID & "," ''Out3ID,"
        strRtn = strRtn & lOut4ID & "," ''Out4ID,"
        ' The last value has no trailing comma, matching Out5ID closing the column list.
        strRtn = strRtn & lOut5ID & "" ''Out5ID"
        strRtn = strRtn & ")"
        GetInsertSQLMsgMessage = strRtn
    End Function


    ' 功能:插入到明细的SQL语句
    ' 输入参数:
    '           lMessageID: 标识ID
    '           strToPersonNo: 发送到人员
    '           bAutoDelFlag: 自动删除标识
    ' 输出参数:
    '           返回信息
    ' 函数调用:
    '           无
    Public Function GetInsertSQLMsgToPerson(ByVal lMessageID As Integer, ByVal strToPersonNo As String, ByVal bAutoDelFlag As Boolean) As String
        Dim strRtn As String
        Dim lAutoDelFlag As Integer

        If bAutoDelFlag Then
            lAutoDelFlag = 1
        Else
            lAutoDelFlag = 0
        End If

        strRtn = "Insert Into MsgToPerson ("
        strRtn = strRtn & "MessageID,"
        strRtn = strRtn & "ToPersonNo,"
        strRtn = strRtn & "ReadFlag,"
        strRtn = strRtn & "DeleteFlag"
        strRtn = strRtn & ") Values("
        strRtn = strRtn & lMessageID & ","
        strRtn = strRtn & "'" & modSQL.FC_FormatSQLString(strToPersonNo) & "',"
        strRtn = strRtn & "0,"
        strRtn = strRtn & lAutoDelFlag & ""
        strRtn = strRtn & ")"
        GetInsertSQLMsgToPerson = strRtn
    End Function

End Module
