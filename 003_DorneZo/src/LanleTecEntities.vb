' 页面以 DorneZo 之名所用的实体：类在 LanleTec（009），此处承其全部行为。
Public Class OMSCusOrder
    Inherits LanleTec.OMSCusOrder
End Class

Public Class OMSCusOrderItem
    Inherits LanleTec.OMSCusOrderItem
End Class

Public Class MTInvoNoterul
    Inherits LanleTec.MTInvoNoterul
End Class

Public Class MTFinItem
    Inherits LanleTec.MTFinItem

    '科目编号 strMyFinItemNo 是否已有
    Public Function ChkExistItemNo(ByVal strMyFinItemNo As String) As Boolean
        ' Returns True when at least one MTFinItem row has this FinItemNo. The number goes through
        ' SB_FormatSQLString before being placed in the quoted literal.
        Return Not G_objService.DB_ExecSelectSQL("Select FinItemNo From MTFinItem Where FinItemNo='" & G_objService.SB_FormatSQLString(strMyFinItemNo) & "'", False).EOF
    End Function
End Class
