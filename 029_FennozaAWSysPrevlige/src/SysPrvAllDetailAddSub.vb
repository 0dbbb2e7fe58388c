Imports ADODB

Partial Public Class SysPrvAllDetail

    ''' <summary>
    ''' Copies each valid sub condition (SysPrvAllItemSub) of the item to the role: type 0 into
    ''' SysPreviligeDetail (query SQL), type 1 into SysPrvStatusDetail (status set), and records the
    ''' link in SysPrvAllDetailSub with PrvOutID = the new row's ID. Other types copy nothing.
    ''' </summary>
    Private Function AddPrvAllDetailSub(ByVal lPreviligeID As Integer, ByVal lPrvAllDetailID As Integer, ByVal lItemID As Integer, ByVal lItemType As Integer) As Boolean
        Dim rsData As Recordset
        Dim strTable As String
        Dim strSQL As String
        Dim lOutID As Integer
        Dim objSub As SysPrvAllDetailSub

        Select Case lItemType
            Case 0 : strTable = "SysPreviligeDetail(PreviligeID,PrvItemIndex,OperatorType,MyValue,ValueType,DBFieldIndex,FormListIndex,RelationType) Select " & lPreviligeID & ",0,OperatorType,MyValue,ValueType,DBFieldIndex,FormListIndex,RelationType"
            Case 1 : strTable = "SysPrvStatusDetail(PreviligeID,PrvStatusItemIdx,OperatorType,MyValue,ValueType,DBFieldIndex,FormListIndex) Select " & lPreviligeID & ",0,OperatorType,MyValue,ValueType,DBFieldIndex,FormListIndex"
            Case Else : Return False
        End Select

        AddPrvAllDetailSub = True
        rsData = G_objService.DB_ExecSelectSQL("Select PrvAllItemSubID From SysPrvAllItemSub Where SubValidFlag=1 And PrvAllItemID=" & lItemID, False)
        While rsData.EOF = False
            ' The values are copied inside the database; only integer keys go into the text.
            strSQL = "Insert Into " & strTable & " From SysPrvAllItemSub Where PrvAllItemSubID=" & CInt(G_objService.SB_MyVal(rsData.Fields("PrvAllItemSubID").Value))
            lOutID = G_objService.DB_GetInsertID(strSQL)
            If lOutID > 0 Then
                objSub = New SysPrvAllDetailSub
                objSub.SetService(G_objService)
                objSub.PrvAllDetailID = CStr(lPrvAllDetailID)
                objSub.PrvAllItemSubID = CInt(G_objService.SB_MyVal(rsData.Fields("PrvAllItemSubID").Value))
                objSub.PrvOutID = lOutID
                If Not objSub.SaveToDB() Then strErrorMsg = strErrorMsg & objSub.ErrorMessage : AddPrvAllDetailSub = False
            Else
                strErrorMsg = strErrorMsg & "新增权限明细错误!"
                AddPrvAllDetailSub = False
            End If
            rsData.MoveNext()
        End While
    End Function

End Class
