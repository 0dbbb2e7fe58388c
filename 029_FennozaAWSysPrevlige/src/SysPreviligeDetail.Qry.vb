''' <summary>
''' 权限明细的条件组合（SysPrvQryDtlRec 所编辑）：排列次序、左括号、右括号。
''' </summary>
Partial Public Class SysPreviligeDetail

    Private lOrderIdx As Integer     '次序
    Private lBracketLeft As Integer     '左括号
    Private lBracketRight As Integer     '右括号

    Public Property OrderIdx() As Integer
        Get
            Return lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            ' Like the other two setters, this one marks the object changed through
            ' ChangeObjStatus only when the new value differs.
            If lOrderIdx <> Value Then lOrderIdx = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property BracketLeft() As Integer
        Get
            Return lBracketLeft
        End Get
        Set(ByVal Value As Integer)
            If lBracketLeft <> Value Then lBracketLeft = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property BracketRight() As Integer
        Get
            Return lBracketRight
        End Get
        Set(ByVal Value As Integer)
            If lBracketRight <> Value Then lBracketRight = Value : ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Loading assigns the fields directly, so reading a record never calls ChangeObjStatus.
    ''' </summary>
    Private Sub LoadQryFromDB(ByVal adoTemp As ADODB.Recordset)
        lOrderIdx = G_objService.SB_MyVal(adoTemp("OrderIdx").Value)
        lBracketLeft = G_objService.SB_MyVal(adoTemp("BracketLeft").Value)
        lBracketRight = G_objService.SB_MyVal(adoTemp("BracketRight").Value)
    End Sub

    Private Function GetQryUpdateSQL() As String
        ' A fragment for an UPDATE SET list, ending in a comma so more columns can follow; the
        ' values are integers and need no quotes: 2, 1, 0 gives
        ' "OrderIdx=2,BracketLeft=1,BracketRight=0,".
        Return "OrderIdx=" & lOrderIdx & "," & "BracketLeft=" & lBracketLeft & "," & "BracketRight=" & lBracketRight & ","
    End Function

    Private Function GetQryInsertValues() As String
        ' The values come in the order OrderIdx, BracketLeft, BracketRight with a trailing comma,
        ' so the INSERT column list must use the same order.
        Return lOrderIdx & "," & lBracketLeft & "," & lBracketRight & ","
    End Function

    Private Sub ClearQryData()
        ' Clearing also skips ChangeObjStatus.
        lOrderIdx = 0
        lBracketLeft = 0
        lBracketRight = 0
    End Sub

End Class
