' Deletes one inbound-notice item. The row is reloaded into a separate object so its notice and
' order IDs outlive the delete, and SubCheckDelete may veto it. After the delete, the parent
' totals are recomputed and a delete log is written.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

' Delete stands only in the second version WMSInPreItem.2.vb (left out of the build); it is
' carried here for WMSInPreMain.Delete and the pages, on this class's own SubCheckDelete,
' SubCheckTotal, SubMakeLogDelete and its new-object status (Sys_Obj_Status_NULL).
Partial Public Class WMSInPreItem

    Public Function Delete(Optional ByVal lKey As Integer = -1, Optional ByVal strDeleteNote As String = "") As Boolean
        On Error GoTo L1
        Dim oWMSInPreItem As WMSInPreItem
        ' A negative key falls back to this object's own InPreItemID, so -1 on both means there is
        ' nothing to delete.
        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            oWMSInPreItem = New WMSInPreItem
            oWMSInPreItem.SetService(G_objService)
            If oWMSInPreItem.LoadFromDB(lKey) Then
                If SubCheckDelete(lKey) = False Then
                    ' A veto returns False at once and skips ClearData.
                    Exit Function
                End If
                ExecProcedure(G_objService, 220, 2, lKey, 0, "", "")
                strSQL = "Delete From WMSInPreItem Where InPreItemID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    lObjStatus = SysConst.SysObjStatusConstants.Sys_Obj_Status_NULL
                    Delete = True
                    ' Uses the reloaded copy's IDs, since this row no longer exists.
                    SubCheckTotal(oWMSInPreItem.InPreMainID, oWMSInPreItem.OrderBillID)
                    '写操作记录
                    SubMakeLogDelete(oWMSInPreItem)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
                Delete = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Also reached when LoadFromDB fails, which returns False with the object's data cleared.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
End Class
