' Looks up one maintained record by either its number or its StandarCode and returns the other
' value as trimmed text. The two functions are mirror queries. Both take the table name and the
' number column from the service's maintenance metadata for the given maintenance type. Both
' return an empty string when nothing matches.
Option Strict On

Module modCommon
    Public Const strPathMaterial As String = ""
    Public Const strPathInOrderBill As String = ""
    Public Const strPathOutOrderBill As String = ""
    Public Const strPathInMain As String = ""
    Public Const strPathOutMain As String = ""
    Public Const strPathInventory As String = ""
    Public strPathBase As String = ""
    Public strPathBack As String = ""

    Public Function CvtStdCodeToNo(ByVal G_objService As CalvoBex.SysServer, ByVal lMTType As CalvoBex.SysConst.MaintainTypeConstants, ByVal strStdCode As String) As String
        Dim rs As ADODB.Recordset

        ' Metadata field 0 is used as the table name and field 1 as the number column; single
        ' quotes in the code are doubled, so O'K becomes O''K inside the SQL literal.
        rs = G_objService.DB_ExecSelectSQL("Select " & G_objService.MT_GetMaintainFieldName(lMTType, 1) & " From " & G_objService.MT_GetMaintainFieldName(lMTType, 0) & " Where StandarCode='" & Replace(strStdCode, "'", "''") & "'", False)
        ' Only the first returned row is read; with duplicates the rest are ignored, and no row
        ' yields an empty string.
        If Not rs.EOF Then
            CvtStdCodeToNo = G_objService.SB_MyTrim(rs.Fields(G_objService.MT_GetMaintainFieldName(lMTType, 1)).Value)
        Else
            CvtStdCodeToNo = ""
        End If
    End Function

    Public Function CvtNoToStdCode(ByVal G_objService As CalvoBex.SysServer, ByVal lMTType As CalvoBex.SysConst.MaintainTypeConstants, ByVal strNo As String) As String
        Dim rs As ADODB.Recordset

        ' Same lookup reversed: it filters on the number column and selects StandarCode, with the
        ' same quote doubling and empty-string result on no match.
        rs = G_objService.DB_ExecSelectSQL("Select StandarCode From " & G_objService.MT_GetMaintainFieldName(lMTType, 0) & " Where " & G_objService.MT_GetMaintainFieldName(lMTType, 1) & "='" & Replace(strNo, "'", "''") & "'", False)
        If Not rs.EOF Then
            CvtNoToStdCode = G_objService.SB_MyTrim(rs.Fields("StandarCode").Value)
        Else
            CvtNoToStdCode = ""
        End If
    End Function

End Module
