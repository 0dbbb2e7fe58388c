''' <summary>
''' Checks whether a fee type number appears in a recordset. An empty recordset returns False;
''' otherwise the recordset is rewound and each trimmed FeeTypeNo compared until a match, leaving
''' the cursor on it or at EOF.
''' </summary>
Module modFeeCheck
    Private Function CheckFeeTypeExist(ByRef G_objService As CalvoBex.SysServer, ByVal strFeeTypeNo As String, ByRef rs As ADODB.Recordset) As Boolean
        If rs.RecordCount = 0 Then
            CheckFeeTypeExist = False
            Exit Function
        End If
        rs.MoveFirst()
        While rs.EOF = False
            If strFeeTypeNo = G_objService.SB_MyTrim(rs.Fields("FeeTypeNo").Value) Then
                CheckFeeTypeExist = True
                Exit Function
            End If
            rs.MoveNext()
        End While
        CheckFeeTypeExist = False
    End Function
End Module
