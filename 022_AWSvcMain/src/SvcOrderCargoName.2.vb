' Keeps one cargo-name record, a name and a mark, in memory and syncs it with the
' SvcOrderCargoName table through a status value. The constructor clears the fields, giving ID -1
' and status NoDefine. LoadFromDB fills them from a row, the CargoName and Mark setters move a
' loaded object to Update, and SaveToDB picks insert, update or nothing from that status. A newly
' inserted row is also linked to an order bill through GetSetIDsString. Every database call goes
' through G_objService, which SetService supplies.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.modPublic
Imports AWSvcMain.modOrderBill
Imports CalvoBex.SysConst

Public Class SvcOrderCargoName
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Read by SaveToDB: NoDefine inserts, Update updates, Load writes nothing, and any other value
    ''' is an error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Plain assignments replace the text, while the error handlers append ErrorToString()'s text
    ''' to whatever is already there.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1 means no row. LoadFromDB sets it on success, and SaveToDB sets it from the
    ''' insert ID.
    ''' </summary>
    Private lOrderCargoNameID As Integer
    Private strCargoName As String
    Private strMark As String

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when connected; otherwise G_objService is left unchanged and
    ''' False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one leaves the status alone, so assigning an ID alone gives
    ''' SaveToDB nothing to update.
    ''' </summary>
    Public Property OrderCargoNameID() As Integer
        Get
            Return lOrderCargoNameID
        End Get
        Set(Value As Integer)
            lOrderCargoNameID=Value
        End Set
    End Property

    Public Property CargoName() As String
        Get
            Return strCargoName
        End Get
        Set(Value As String)
            ' Only a real change calls ChangeObjStatus, so reassigning the same value keeps a
            ' loaded object in Load and SaveToDB skips it.
            If strCargoName <> Value Then
                strCargoName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mark() As String
        Get
            Return strMark
        End Get
        Set(Value As String)
            If strMark <> Value Then
                strMark = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative or omitted key falls back to the current ID; if that is also negative, False is
    ''' returned untouched. Any other failure, including a missing row, reaches L1, which clears the
    ''' fields and ID.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' ** 功能                            通过键值将一个OBJECT从数据库加载到OBJECT中
        ' **　        LoadFromDB      若执行成功返回(True)，反之(False)
        On Error GoTo L1
        ' 主程序开始
        If lKey < 0 Then
            lKey = lOrderCargoNameID
        End If
        If lKey < 0 Then
            Return False
        End If
        Dim bFlag As Boolean
        bFlag = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lOrderCargoNameID = lKey
                bFlag = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = 1
        ' 主程序结束
        Return bFlag
L1:
        Me.ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a row and then detaches it: ID -1 and status NoDefine make the next SaveToDB insert a
    ''' copy as a new row. If the key is the one already loaded, the values in memory are reused
    ''' without a query.
    ''' </summary>
    Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean
        '将一个数据库中的信息复制到OBJECT中
        If lKey < 0 Then
            lKey = lOrderCargoNameID
        End If
        If lKey < 0 Then
            Return False
        End If

        If lKey = lOrderCargoNameID And lObjStatus = SysObjStatusConstants.sound_Objstatus_Load Then
            lOrderCargoNameID = -1
            lObjStatus = SysObjStatusConstants.sound_NoDefine
            Return True
        End If

        If LoadFromDB(lKey) Then
            lOrderCargoNameID = -1
            lObjStatus = SysObjStatusConstants.sound_NoDefine
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' lFromType and lBillKey matter only on the insert path. Success leaves status Load, so a
    ''' repeat call without changes returns True and writes nothing. Status Add falls to the Case
    ''' Else error.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer,
                             ByVal lBillKey As Integer
                            ) As Boolean
        '此过程在上层事件中完成
        '保存一个OBJECT至数据库中
        On Error GoTo L1
        ' 主程序开始
        Dim bFlag As Boolean
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.sound_NoDefine
                    '新建数据
                    strSQL = GetInsertSQL()
                    ' A returned ID of zero or less counts as a failed insert. On success, the new
                    ' ID is linked to bill lBillKey through lFromType; a failed link returns False.
                    lOrderCargoNameID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderCargoNameID > 0 Then
                        ' Status becomes Load before the link is written. After a failed link the
                        ' row and its ID remain, and a second SaveToDB will not insert it again.
                        lObjStatus = SysObjStatusConstants.sound_Objstatus_Load
                        bFlag = True
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType,
                                                                      SvcIDOrderBillConstants.sys_isOrderCargoNameID,
                                                                      lBillKey, lOrderCargoNameID), False) Then
                            strErrorMsg = "关联单据错误!"
                            GoTo L1
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.sound_Objstatus_Update
                    '更新数据
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.sound_Objstatus_Load
                        bFlag = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.sound_Objstatus_Load
                    '未改变，不处理
                    bFlag = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' 主程序结束
        Return bFlag
L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' A successful delete always ends in ClearData, even when a key other than the object's own
    ''' was deleted. A negative key returns False with the message set directly and no ErrorToString
    ''' text.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' ** 返回　　：Delete       若执行成功返回(True)，反之(False)
        On Error GoTo L1
        ' 主程序开始
        If lKey < 0 Then
            lKey = lOrderCargoNameID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Dim bFlag As Boolean
        bFlag = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            strSQL = "Delete SvcOrderCargoName Where OrderCargoNameID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.sound_NoDefine
                bFlag = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bFlag = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' 主程序结束
        Me.ClearData()
        Return bFlag
L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills only the name and mark; LoadFromDB sets the ID after success. A missing row returns
    ''' False through Exit Function, and the caller then clears the object.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' ** 返回　　：LoadDataFromDB      若执行成功返回(True)，反之(False)
        Dim bFlag As Boolean
        Dim rsTmp As Recordset
        Dim strSQL As String
        On Error GoTo L0
        ' 主程序开始
        strSQL = "Select * From SvcOrderCargoName" _
            & " Where OrderCargoNameID = " & lKey
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTmp.EOF Then
            bFlag = False
            rsTmp.Close()
            Exit Function
        End If
        bFlag = True
        ' 字符串以及Variant型
        strCargoName = G_objService.SB_MyTrim(rsTmp.Fields("CargoName").Value)
        strMark = G_objService.SB_MyTrim(rsTmp.Fields("Mark").Value)
        rsTmp.Close()
        ' 主程序结束
        Return bFlag
L0:
        strErrorMsg &= ErrorToString()
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ObjectStateEnum.adStateOpen Then
            rsTmp.Close()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Text values go through SB_FormatSQLString, while the ID is concatenated as a number. The row
    ''' targeted is the current ID, which SaveToDB reaches only in Update status.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        ' ** 功能                            将当前OBJECT信息保存到数据库中的更新SQL
        Dim strTmp As String
        strTmp = "Update SvcOrderCargoName Set "
        strTmp &= "CargoName='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strTmp &= "Mark='" & G_objService.SB_FormatSQLString(strMark) & "'"
        strTmp &= " Where OrderCargoNameID=" & lOrderCargoNameID

        Return strTmp
    End Function

    ''' <summary>
    ''' The ID column is left out, and DB_GetInsertID in SaveToDB returns the new ID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strTmp As String
        strTmp = "Insert Into SvcOrderCargoName ("
        strTmp &= "CargoName,"
        strTmp &= "Mark"
        strTmp &= ") Values("
        strTmp &= "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strTmp &= "'" & G_objService.SB_FormatSQLString(strMark) & "'"
        strTmp &= ")"

        Return strTmp
    End Function

    ''' <summary>
    ''' With bCopy True the name and mark are kept while the ID and status reset, so the values are
    ''' ready to insert as a new row.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' ** 功能                            初始化OBJECT的内容
        ' 主程序开始
        If Not bCopy Then
            strCargoName = ""
            strMark = ""
        End If
        lObjStatus = SysObjStatusConstants.sound_NoDefine
        lOrderCargoNameID=-1
        ' 主程序结束
    End Sub

    Private Sub SetDefaultNew()
        ' ** 功能                            设置该OBJECT缺省的变量值
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Load moves, to Update. NoDefine stays so a new object still inserts, and Update and Add
    ''' are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' ** 功能                            改变过程
        ' 主程序开始
        Select Case lObjStatus
            Case SysObjStatusConstants.sound_NoDefine
            Case SysObjStatusConstants.sound_Objstatus_Load
                lObjStatus = SysObjStatusConstants.sound_Objstatus_Update
            Case SysObjStatusConstants.sound_Objstatus_Update
            Case SysObjStatusConstants.sound_Objstatus_Add
        End Select
    End Sub

End Class
