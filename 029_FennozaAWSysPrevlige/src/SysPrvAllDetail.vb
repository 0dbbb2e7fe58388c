' Keeps one SysPrvAllDetail row, which links a privilege condition item to a privilege ID, and
' saves it with the same status scheme as SysPrtSend: setters move status 1 to 2, and SaveToDB
' inserts at 0, updates at 2 and does nothing at 1. AddToPrvAllDetail is the higher-level entry
' point. It loads the condition item and refuses a second link when the item does not allow
' several. It then saves a new detail through a fresh instance and regenerates the stored per-form
' privilege data. That regeneration runs MakeAllFormPrv once per form index, taken either from a
' join over the privilege's valid items or from a comma list of index and type pairs, and each
' call replaces the form's rows with one delete-then-insert batch.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysBaseCargo
Imports CalvoBex.SysServer
Imports CalvoBex.SysConst

Partial Public Class SysPrvAllDetail
    Inherits SysBaseCargo

#Region "属性定义"

    ''' <summary>
    ''' Same status codes as SysPrtSend: 0 means insert on save, 1 unchanged, 2 update on save.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants     '对象状态
    Private strErrorMsg As String                   '最近错误信息
    ''' <summary>
    ''' -1 after ClearData means no stored row; LoadFromDB and CopyFromDB fall back to this value
    ''' when given no key.
    ''' </summary>
    Private lPrvAllDetailID As Integer              '权限联合ID
    Private lPrvAllItemID As Integer                '权限条件SysPrvAllItemID
    Private lPrvOutID As Integer                    '输出权限SysPrvStatusSetID
    Private lPreviligeID As Integer                 '权限ID
#End Region

#Region "外部方法"
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it is connected; AddToPrvAllDetail hands this object's service
    ''' to the instances it creates, so it must be set here first.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Setting the ID leaves the status alone; it only picks the row that later loads and updates
    ''' address.
    ''' </summary>
    Public Property PrvAllDetailID() As Integer
        Get
            PrvAllDetailID = lPrvAllDetailID
        End Get
        Set(ByVal Value As Integer)
            lPrvAllDetailID = Value
        End Set
    End Property

    Public Property PrvAllItemID() As Integer
        Get
            PrvAllItemID = lPrvAllItemID
        End Get
        Set(ByVal Value As Integer)
            If lPrvAllItemID <> Value Then
                lPrvAllItemID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrvOutID() As Integer
        Get
            PrvOutID = lPrvOutID
        End Get
        Set(ByVal Value As Integer)
            If lPrvOutID <> Value Then
                lPrvOutID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreviligeID() As Integer
        Get
            PreviligeID = lPreviligeID
        End Get
        Set(ByVal Value As Integer)
            If lPreviligeID <> Value Then
                lPreviligeID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative key falls back to the current ID; if that is still negative the call returns the
    ''' default False without touching the object.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        If lKey < 0 Then lKey = lPrvAllDetailID
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' Any read failure resets the object through ClearData, so all IDs become -1 and the
            ' status becomes 0.
            If Not LoadDataFromDB(lKey) Then GoTo ErrorHandler
            lPrvAllDetailID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        lObjStatus = 1
        Exit Function

ErrorHandler:
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Example: an object loaded from row 9 with status 1 and called with 9 just becomes ID -1 with
    ''' status 0; the next SaveToDB inserts a copy with the same item, output and privilege IDs.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPrvAllDetailID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lPrvAllDetailID And lObjStatus = 1 Then
            lPrvAllDetailID = -1
            lObjStatus = 0
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) Then
                lPrvAllDetailID = -1
                lObjStatus = 0
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler
        SaveToDB = False

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case 0
                    strSQL = GetInsertSQL()
                    ' A returned key of zero or less counts as a failed insert.
                    lPrvAllDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPrvAllDetailID > 0 Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case 2
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case 1
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

#End Region

#Region "内部方法"

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset

        On Error GoTo ErrorHandler
        ' All three IDs are read with SB_MyVal straight into the fields, bypassing the setters, so
        ' the status is not changed here.
        rsData = G_objService.DB_ExecSelectSQL("Select * From SysPrvAllDetail Where PrvAllDetailID = " & lKey, False)

        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        lPrvAllItemID = G_objService.SB_MyVal(rsData.Fields("PrvAllItemID").Value)
        lPrvOutID = G_objService.SB_MyVal(rsData.Fields("PrvOutID").Value)
        lPreviligeID = G_objService.SB_MyVal(rsData.Fields("PreviligeID").Value)
        rsData.Close()
        Exit Function

' This handler leaves the fields as they are; the ClearData call in LoadFromDB's handler is what
' resets them.
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        Exit Function
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysPrvAllDetail Set "
        ' Only integer IDs are written, so no quoting is needed; the update is keyed on
        ' PrvAllDetailID.
        strSQL = strSQL & "PrvAllItemID=" & lPrvAllItemID & ","
        strSQL = strSQL & "PrvOutID=" & lPrvOutID & ","
        strSQL = strSQL & "PreviligeID=" & lPreviligeID & ""
        strSQL = strSQL & " Where PrvAllDetailID=" & lPrvAllDetailID

        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysPrvAllDetail ("
        strSQL = strSQL & "PrvAllItemID,"
        strSQL = strSQL & "PrvOutID,"
        strSQL = strSQL & "PreviligeID"
        strSQL = strSQL & ") Values("

        ' The new row's ID is generated by the database and read back in SaveToDB.
        strSQL = strSQL & lPrvAllItemID & ","
        strSQL = strSQL & lPrvOutID & ","
        strSQL = strSQL & lPreviligeID & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Every ID, including the three link IDs, becomes -1, so a detail saved without setting
    ''' PrvOutID stores -1 in that column.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = 0
        lPrvAllDetailID = -1
        lPrvAllItemID = -1
        lPrvOutID = -1
        lPreviligeID = -1
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only status 1 becomes 2; a new object remains 0 and is still inserted.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case 0
                '新增不变
            Case 2
                '修改不变
            Case 1
                lObjStatus = 2
            Case 3
                '删除
        End Select
    End Sub

    ''' <summary>
    ''' Inside this method lPreviligeID is the parameter, not the field of the same name. Example:
    ''' AddToPrvAllDetail(5, 3) loads item 5, checks it against privilege 3, saves a new detail with
    ''' item 5, privilege 3 and PrvOutID -1, and then rebuilds privilege 3's per-form data.
    ''' </summary>
    Public Function AddToPrvAllDetail(ByVal lItemID As Integer, ByVal lPreviligeID As Integer) As Boolean
        Dim objPrvDetail As SysPrvAllDetail
        Dim objPrvALLItem As SysPrvAllItem
        Dim bResult As Boolean

        ' Item IDs of zero or below are rejected before any database work.
        If lItemID <= 0 Then Return False
        bResult = False

        objPrvALLItem = New SysPrvAllItem
        objPrvALLItem.SetService(G_objService)
        objPrvDetail = New SysPrvAllDetail

        If objPrvALLItem.LoadFromDB(lItemID) Then
            ' A nonzero MultiFlag means the item may be linked to the same privilege more than
            ' once, so the duplicate check is skipped.
            If CanAddPrvAllItem(objPrvALLItem.PrvAllItemID, lPreviligeID, objPrvALLItem.MultiFlag <> 0) = False Then Return False

            objPrvDetail.SetService(G_objService)
            objPrvDetail.PrvAllItemID = lItemID
            objPrvDetail.PreviligeID = lPreviligeID
            ' The save runs on objPrvDetail, so a save failure leaves its message in
            ' objPrvDetail.ErrorMessage rather than in this object.
            bResult = objPrvDetail.SaveToDB()
            If bResult Then
                ' Both follow-up steps use the ID that SaveToDB has just assigned to the new
                ' detail.
                AddPrvAllDetailSub(lPreviligeID, objPrvDetail.PrvAllDetailID, lItemID, objPrvALLItem.ItemType)
                Call MakeAllPrv(objPrvDetail.PrvAllDetailID, lPreviligeID)
            End If
        Else
            strErrorMsg = "转载SysPrvAllItem错误!"
        End If

        AddToPrvAllDetail = bResult
    End Function

    '同一权限条件不可再重复添加
    Private Function CanAddPrvAllItem(ByVal lAllItemID As Integer, ByVal lPreviligeID As Integer, ByVal bMultiFlag As Boolean) As Boolean
        ' Returns True at once when bMultiFlag is set; otherwise any existing row pairing the item
        ' with this privilege yields False and a message. Here too lPreviligeID is the parameter,
        ' not the field.
        Dim rsData As Recordset

        If bMultiFlag = False Then
            rsData = G_objService.DBConnection.Execute("Select * From SysPrvAllDetail Where PrvAllItemID=" & lAllItemID & " And PreviligeID=" & lPreviligeID)
            If rsData.EOF = False Then
                rsData.Close()
                strErrorMsg = "此权限条件已经存在！" & vbCrLf & "本条件只能添加一次！"
                CanAddPrvAllItem = False
                Exit Function
            End If
            rsData.Close()
        End If

        CanAddPrvAllItem = True
    End Function

    ''' <summary>
    ''' Looks up an operation item by index and returns its value index, passing its bit index back
    ''' through lBit; with no matching row it returns -1 and leaves lBit unchanged.
    ''' </summary>
    Private Function GetValBitOpItem(ByVal lItemIdx As Integer, ByRef lBit As Integer) As Integer
        Dim rsData As Recordset

        rsData = G_objService.DBConnection.Execute("Select PrvOpItemValIdx,PrvOpItemBitIdx From SysPrvOPItem Where PrvOpItemIdx=" & lItemIdx)

        If rsData.EOF = False Then
            lBit = G_objService.SB_MyVal(rsData.Fields("PrvOpItemBitIdx").Value)
            GetValBitOpItem = G_objService.SB_MyVal(rsData.Fields("PrvOpItemValIdx").Value)
            rsData.Close()
            Exit Function
        End If
        rsData.Close()

        Return -1
    End Function

    ''' <summary>
    ''' Same lookup against SysFormList by form index: the value index is returned and the bit index
    ''' comes back through lBit, or -1 with lBit untouched when no row matches.
    ''' </summary>
    Private Function GetValBitForm(ByVal lItemIdx As Integer, ByRef lBit As Integer) As Integer
        Dim rsData As Recordset

        rsData = G_objService.DBConnection.Execute("Select PvValIndex,PvBitIndex From SysFormList Where FormListIndex=" & lItemIdx)

        If rsData.EOF = False Then
            lBit = G_objService.SB_MyVal(rsData.Fields("PvBitIndex").Value)
            GetValBitForm = G_objService.SB_MyVal(rsData.Fields("PvValIndex").Value)
            rsData.Close()
            Exit Function
        End If
        rsData.Close()

        Return -1
    End Function

    Private Function MakeAllPrv(ByVal lPrvDtlID As Integer, ByVal lPrvID As Integer) As Boolean
        Dim rsData As Recordset

        ' The join gathers the form index of every valid sub-item (SubValidFlag 1) whose item type
        ' is 0 or 1, across all details of the privilege rather than only the detail just added,
        ' ordered by form index.
        rsData = G_objService.DBConnection.Execute("Select FormListIndex,ItemType " _
                                                & "from SysPrvAllDetail,SysPrvAllItem,SysPrvAllItemSub " _
                                                & "Where SysPrvAllDetail.PrvAllItemID=SysPrvAllItem.PrvAllItemID " _
                                                & "and SysPrvAllItem.PrvAllItemID=SysPrvAllItemSub.PrvAllItemID " _
                                                & "And SysPrvAllItemSub.SubValidFlag=1 " _
                                                & "And (ItemType=0 Or ItemType=1) " _
                                                & "And PreviligeID=" & lPrvID _
                                                & " Order By FormListIndex")

        ' A form index that appears in several rows is regenerated once per row.
        While rsData.EOF = False
            Call MakeAllFormPrv(G_objService.SB_MyVal(rsData.Fields("ItemType").Value), G_objService.SB_MyVal(rsData.Fields("FormListIndex").Value), lPrvID)
            rsData.MoveNext()
        End While
        rsData.Close()
    End Function

    ''' <summary>
    ''' strFormIdxs holds alternating form index and type values separated by commas.
    ''' </summary>
    Public Sub MakeAllPrvstrFormIdxs(ByVal strFormIdxs As String, ByVal lPrvID As Integer)
        Dim lI As Integer, lCnt As Integer
        Dim lIdx As Integer, lAType As Integer

        ' The division is floating point and its result is rounded into an Integer, so "12,1,15,0"
        ' gives 4 items and 2 pairs, while 5 items gives 2.5, which rounds to 2.
        lCnt = G_objService.SB_SeperateGetCount(strFormIdxs, ",") / 2 '一组面积号及面积类型
        For lI = 1 To lCnt
            ' Items are numbered from 1: pair lI uses position 2*lI-1 for the form index and 2*lI
            ' for the type, so in the example above pair 2 reads 15 and 0.
            lIdx = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strFormIdxs, (lI - 1) * 2 + 1, ","))
            lAType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strFormIdxs, (lI - 1) * 2 + 2, ","))
            ' Pairs whose form index is zero or negative are skipped.
            If lIdx > 0 Then
                Call MakeAllFormPrv(lAType, lIdx, lPrvID)
            End If
        Next lI
    End Sub


    ''' <summary>
    ''' Private overload with the same pair-list loop; VB chooses it over the other MakeAllPrv
    ''' because the first argument is a String.
    ''' </summary>
    Private Function MakeAllPrv(ByVal strFormIdxs As String, ByVal lPrvID As Integer) As Boolean
        Dim lI As Integer, lCnt As Integer
        Dim lIdx As Integer, lAType As Integer

        lCnt = G_objService.SB_SeperateGetCount(strFormIdxs, ",") / 2 '一组面积号及面积类型
        For lI = 1 To lCnt
            lIdx = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strFormIdxs, (lI - 1) * 2 + 1, ","))
            lAType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strFormIdxs, (lI - 1) * 2 + 2, ","))
            If lIdx > 0 Then
                Call MakeAllFormPrv(lAType, lIdx, lPrvID)
            End If
        Next lI
    End Function

    Private Function MakeAllFormPrv(ByVal lItemType As Integer, ByVal lFormIdx As Integer, ByVal lPrvID As Integer) As Boolean
        Dim strSql As String, strSqlT As String
        Dim strOutIdxI As String = ""

        ' Type 1 rebuilds the form's SysPrvStatusSet rows and type 0 rebuilds its
        ' SysPreviligeQrySQL rows; any other type, or a form index of zero or below, yields no
        ' statement and False.
        If lItemType = 1 And lFormIdx > 0 Then
            ' The delete is placed ahead of the insert in the same batch, so the form's old rows
            ' are removed before the new ones are added.
            strSqlT = "Delete SysPrvStatusSet Where PreviligeID= " & lPrvID & " And FormListIndex=" & lFormIdx & vbCrLf
            strSql = GetInsertSQLStatusSet(G_objService, lPrvID, lFormIdx, MakeToPrvStatusSet(G_objService, lFormIdx, lPrvID), 1, "") & vbCrLf
            If Len(strSql) > 0 Then strOutIdxI = strOutIdxI & strSqlT & strSql
        End If

        If lItemType = 0 And lFormIdx > 0 Then '一个面积只保留一条记录
            strSqlT = "Delete SysPreviligeQrySQL Where PreviligeID= " & lPrvID & " And FormListIndex=" & lFormIdx & vbCrLf
            strSql = GetPrvQryInsertSQL(G_objService, lPrvID, lFormIdx, MakeToQrySQL(G_objService, lFormIdx, lPrvID), "") & vbCrLf
            If Len(strSql) > 0 Then strOutIdxI = strOutIdxI & strSqlT & strSql
        End If

        ' Both statements go to the connection as one text separated by line breaks, in a single
        ' Execute call.
        If Len(strOutIdxI) > 0 Then
            G_objService.DBConnection.Execute(strOutIdxI)
            MakeAllFormPrv = True
        Else
            Return False
        End If
    End Function

#End Region

End Class
