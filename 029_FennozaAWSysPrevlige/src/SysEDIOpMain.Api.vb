' Extends the nine-argument MakeEDIResult: after it succeeds, this takes the highest EDIOpHisID
' among all main records of the same EDI type, writes strMyOutKey2 into that history row's
' HisKey2, and sets OPType and OutKey2 on the main record that row belongs to. The row is chosen
' by EDI type, not by lMyMainID. A failed base call returns False with nothing updated; once it
' succeeds, the result is True whatever the two updates return. Text values are passed through
' SB_FormatSQLString and quoted, while numbers are concatenated as they are.
Partial Public Class SysEDIOpMain

    ''' <summary>
    ''' 接口调用记录（API 页面所用形式）：同 9 参数形式，另记第二外部键 strMyOutKey2（主记录 OutKey2、历史 HisKey2）与操作类型 lMyOPType（主记录 OPType）。
    ''' </summary>
    Public Function MakeEDIResult(ByVal lMyEDIType As Integer, ByVal bUpdateMain As Boolean, ByVal lEDIResult As Integer, ByVal strMyEDIErrMsg As String,
                                  ByVal lMyMainID As Integer, ByVal lMySubID As Integer, ByVal strMyOutKey1 As String, ByVal strMyEDI As String,
                                  ByVal strMyOutKey2 As String, ByVal strMyNote As String, ByVal lMyOPType As Integer) As Boolean
        If Not MakeEDIResult(lMyEDIType, bUpdateMain, lEDIResult, strMyEDIErrMsg, lMyMainID, lMySubID, strMyOutKey1, strMyEDI, strMyNote) Then Return False
        Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select Max(EDIOpHisID) As HisID From SysEDIOpHis Where EDIOpMainID In (Select EDIOpMainID From SysEDIOpMain Where EDIType=" & lMyEDIType & ")", False)
        If rs.EOF Then rs.Close() : Return True
        Dim lHisID As Integer = G_objService.SB_MyVal(rs.Fields("HisID").Value)
        rs.Close()
        G_objService.DB_ExecUpdateSQL("Update SysEDIOpHis Set HisKey2='" & G_objService.SB_FormatSQLString(strMyOutKey2) & "' Where EDIOpHisID=" & lHisID, False)
        G_objService.DB_ExecUpdateSQL("Update SysEDIOpMain Set OPType=" & lMyOPType & ",OutKey2='" & G_objService.SB_FormatSQLString(strMyOutKey2) & "' Where EDIOpMainID=(Select EDIOpMainID From SysEDIOpHis Where EDIOpHisID=" & lHisID & ")", False)
        Return True
    End Function

End Class
