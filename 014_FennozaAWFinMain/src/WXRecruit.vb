' Holds one row of the WXRecruit table in memory and moves it to and from the database through SQL
' text built by string concatenation. The field lObjStatus drives persistence: ClearData sets New,
' a successful load sets Load, a setter that really changes a value turns Load into Change, and
' SaveToDB then chooses INSERT for New, UPDATE for Change and no database call for Load. Every
' database read, write and change-log lookup goes through G_objService, which SetService assigns
' only when the given server reports a connection. SaveToDB and Delete report failure through
' ErrorMessage, while the loaders just return False.
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class WXRecruit
    Inherits SysBaseCargo
    '对象数据项
    Private lObjStatus As SysObjStatusConstants '操作状态
    ''' <summary>
    ''' Only SaveToDB and Delete assign this, and nothing clears it on success, so after a later
    ''' successful call it can still hold an earlier message.
    ''' </summary>
    Private strErrorMsg As String '错误消息

    Dim strRecruitTitle As String 
    Dim strRecruitDesc As String 
    Dim strRecruitRequirement As String 
    Dim dtRecruitDate As Date 
    Dim lValidFlag As Integer 
    Dim strCreator As String 
    Dim dtCreateDate As Date 
    ''' <summary>
    ''' Holds -1 while the object has no row; LoadFromDB, CopyFromDB and Delete fall back to it when
    ''' called without a key, and ChangeLog skips logging while it is zero or less.
    ''' </summary>
    Dim lRecruitID As Integer
    Dim strItemNameE As String 
    Dim lintorder As Integer 
    Dim strRecruitDescE As String 
    Dim strRecruitRequirementE As String 
    
    ''' <summary>
    ''' Through SetDefaultNew and ClearData a new object starts in New status with ID -1, empty
    ''' strings, zero integers and 1900-01-01 dates, so its first save is an INSERT.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the server is not connected the previous G_objService is kept and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return Me.lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Unlike the data setters this does not go through ChangeObjStatus, so a caller can
            ' force a state, for example Change to make SaveToDB issue an UPDATE.
            If Me.lObjStatus <> Value Then
                Me.lObjStatus = Value
            End If
        End Set
    End Property

    '错误消息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.strErrorMsg
        End Get
    End Property

    Public Property RecruitTitle() As String
        Get
            Return Me.strRecruitTitle
        End Get
        Set(ByVal Value As String)
            ' Only a real change is logged and marks the object; assigning the same value leaves a
            ' loaded object in Load, so SaveToDB writes nothing. VB string comparison treats
            ' Nothing and "" as equal here.
            If Me.strRecruitTitle <> Value Then
                ChangeLog("RecruitTitle", Me.strRecruitTitle, Value)
                Me.strRecruitTitle = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RecruitDesc() As String
        Get
            Return Me.strRecruitDesc
        End Get
        Set(ByVal Value As String)
            If Me.strRecruitDesc <> Value Then
                ChangeLog("RecruitDesc", Me.strRecruitDesc, Value)
                Me.strRecruitDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RecruitRequirement() As String
        Get
            Return Me.strRecruitRequirement
        End Get
        Set(ByVal Value As String)
            If Me.strRecruitRequirement <> Value Then
                ChangeLog("RecruitRequirement", Me.strRecruitRequirement, Value)
                Me.strRecruitRequirement = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RecruitDate() As Date
        Get
            Return Me.dtRecruitDate
        End Get
        Set(ByVal Value As Date)
            If Me.dtRecruitDate <> Value Then
                ' ChangeLog takes strings, so the old and new dates are converted to text for the
                ' log.
                ChangeLog("RecruitDate", Me.dtRecruitDate, Value)
                Me.dtRecruitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return Me.lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lValidFlag <> Value Then
                ChangeLog("ValidFlag", Me.lValidFlag, Value)
                Me.lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Creator() As String
        Get
            Return Me.strCreator
        End Get
        Set(ByVal Value As String)
            If Me.strCreator <> Value Then
                ChangeLog("Creator", Me.strCreator, Value)
                Me.strCreator = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CreateDate() As Date
        Get
            Return Me.dtCreateDate
        End Get
        Set(ByVal Value As Date)
            If Me.dtCreateDate <> Value Then
                ChangeLog("CreateDate", Me.dtCreateDate, Value)
                Me.dtCreateDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RecruitID() As Integer
        Get
            Return Me.lRecruitID
        End Get
        Set(ByVal Value As Integer)
            ' This setter neither logs nor changes status; altering the ID of a changed object
            ' makes the next UPDATE target the row with the new ID.
            Me.lRecruitID = Value
        End Set
    End Property

    Public Property ItemNameE() As String
        Get
            Return Me.strItemNameE
        End Get
        Set(ByVal Value As String)
            If Me.strItemNameE <> Value Then
                ChangeLog("ItemNameE", Me.strItemNameE, Value)
                Me.strItemNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property intorder() As Integer
        Get
            Return Me.lintorder
        End Get
        Set(ByVal Value As Integer)
            If Me.lintorder <> Value Then
                ChangeLog("intorder", Me.lintorder, Value)
                Me.lintorder = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RecruitDescE() As String
        Get
            Return Me.strRecruitDescE
        End Get
        Set(ByVal Value As String)
            If Me.strRecruitDescE <> Value Then
                ChangeLog("RecruitDescE", Me.strRecruitDescE, Value)
                Me.strRecruitDescE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RecruitRequirementE() As String
        Get
            Return Me.strRecruitRequirementE
        End Get
        Set(ByVal Value As String)
            If Me.strRecruitRequirementE <> Value Then
                ChangeLog("RecruitRequirementE", Me.strRecruitRequirementE, Value)
                Me.strRecruitRequirementE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    
    '从数据库中读取数据到对象的数据项
    '参数MainKey定义唯一读取数据的主键


    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative key falls back to the current ID; on a cleared object that is also -1, so
        ' LoadFromDB() returns False without querying, e.g. right after New.
        If lKey < 0 Then
            lKey = Me.lRecruitID
        End If
        If lKey < 0 Then
            Return False
        End If

        If LoadDataFromDB(lKey) Then
            ' LoadDataFromDB leaves the ID and status alone, so they are set here only after the
            ' row has been read.
            Me.lRecruitID = lKey
            ' Status becomes Load, so a freshly loaded object is written back with an UPDATE only
            ' after a property has changed.
            Me.lObjStatus = SysObjStatusConstants.ObjStatusLoad
            Return True
        Else
            ' A failed load wipes every field and resets the ID to -1, so unsaved edits are lost
            ' even if the object held data before.
            ClearData()
            Return False
        End If
    End Function

    '从数据库中读取已存在的数据生成新的对象
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = Me.lRecruitID
        End If
        If lKey < 0 Then
            Return False
        End If
        ' When the object already holds this row unchanged, only the status flips to New; the ID
        ' stays, but a New save overwrites it with the inserted key.
        If lKey = Me.lRecruitID And Me.lObjStatus = SysObjStatusConstants.ObjStatusLoad Then
            Me.lObjStatus = SysObjStatusConstants.ObjStatusNew
            Return True
        Else
            ' Otherwise the row is read and the ID dropped to -1, so the next SaveToDB inserts a
            ' duplicate row with the same content.
            If LoadFromDB(lKey) Then
                Me.lRecruitID = -1
                Me.lObjStatus = SysObjStatusConstants.ObjStatusNew
                Return True
            Else
                Return False
            End If
        End If
    End Function

    '将借赁的数据存入数据库

    '设置数据状态
    '判断数据状态，不是UPDATE就是ADD 
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            ' Any exception from building or running the SQL is caught below and its message
            ' stored in ErrorMessage.
            Select Case Me.lObjStatus
                Case SysObjStatusConstants.ObjStatusNew
                    '创建插入数据SQL语句
                    strSQL = GetInsertSQL()
                    ' A new key above zero counts as success; on failure the status stays New and
                    ' lRecruitID keeps whatever value came back.
                    Me.lRecruitID = G_objService.DB_GetInsertID(strSQL, False)
                    If Me.lRecruitID > 0 Then
                        Me.lObjStatus = SysObjStatusConstants.ObjStatusLoad
                        Return True
                    Else
                        Me.strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.ObjStatusChange
                    '创建更新数据SQL语句
                    strSQL = GetUpdateSQL()
                    ' After a successful UPDATE the status returns to Load, so saving again
                    ' without further edits issues no SQL.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        Me.lObjStatus = SysObjStatusConstants.ObjStatusLoad
                        Return True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' A loaded, unchanged object has nothing to write, so True is returned without
                ' touching the database.
                Case SysObjStatusConstants.ObjStatusLoad
                    Return True
                ' Any other status, such as Del, is rejected with an error message rather than a
                ' database call.
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            Me.strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '删除一条记录
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        If lKey < 0 Then
            lKey = Me.lRecruitID
        End If
        If lKey < 0 Then
            Me.strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' The row is loaded first to confirm it exists; as a side effect this overwrites the
        ' object's fields with that row even when lKey differs from the object's own ID.
        If Not LoadDataFromDB(lKey) Then
            Me.strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        strSQL = "Delete From WXRecruit Where RecruitID= " & lKey
        Try
            ' On success the object is cleared to New with ID -1, so a later SaveToDB would insert
            ' it as a fresh empty row.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                Me.lObjStatus = SysObjStatusConstants.ObjStatusNew
                Me.ClearData()
                Return True
            Else
                Me.strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            Me.strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '从数据库中读取数据到对象的数据项
    '参数MainKey定义唯一读取数据的主键

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objData As DataTable
        Try
            ' The key is an Integer, so the concatenated WHERE clause contains only a signed
            ' number.
            objData = G_objService.DB_ExecSelectSQLTable("Select * From WXRecruit Where RecruitID= " & lKey, False)
            If objData Is Nothing Then
                Return False
            End If
            ' Only the first returned row is read; an empty result counts as not found.
            If objData.Rows.Count = 0 Then
                Return False
            End If

            ' Each column goes through the service's trim, date or value helper before being
            ' stored; status and ID are left for the caller to set.
            Me.strRecruitTitle = G_objService.SB_MyTrim(objData.Rows(0)("RecruitTitle"))
            Me.strRecruitDesc = G_objService.SB_MyTrim(objData.Rows(0)("RecruitDesc"))
            Me.strRecruitRequirement = G_objService.SB_MyTrim(objData.Rows(0)("RecruitRequirement"))
            Me.dtRecruitDate = G_objService.DB_MyDate(objData.Rows(0)("RecruitDate"))
            Me.lValidFlag = CInt(G_objService.SB_MyVal(objData.Rows(0)("ValidFlag")))
            Me.strCreator = G_objService.SB_MyTrim(objData.Rows(0)("Creator"))
            Me.dtCreateDate = G_objService.DB_MyDate(objData.Rows(0)("CreateDate"))
            Me.strItemNameE = G_objService.SB_MyTrim(objData.Rows(0)("ItemNameE"))
            Me.lintorder = CInt(G_objService.SB_MyVal(objData.Rows(0)("intorder")))
            Me.strRecruitDescE = G_objService.SB_MyTrim(objData.Rows(0)("RecruitDescE"))
            Me.strRecruitRequirementE = G_objService.SB_MyTrim(objData.Rows(0)("RecruitRequirementE"))
            Return True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("WXRecruit.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    '生成一条更新借赁的SQL语句
    Public Function GetUpdateSQL() As String
        ' Every column is written, not only the changed ones; strings pass through
        ' SB_FormatSQLString inside quotes, dates use yyyy-MM-dd HH:mm:ss, and integers go in
        ' unquoted.
        Dim strSQL As String = "Update WXRecruit Set "

        strSQL &= "RecruitTitle ='" & G_objService.SB_FormatSQLString(Me.strRecruitTitle) & "',"
        strSQL &= "RecruitDesc ='" & G_objService.SB_FormatSQLString(Me.strRecruitDesc) & "',"
        strSQL &= "RecruitRequirement ='" & G_objService.SB_FormatSQLString(Me.strRecruitRequirement) & "',"
        strSQL &= "RecruitDate ='" & Format(Me.dtRecruitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "ValidFlag =" & Me.lValidFlag & ","
        strSQL &= "Creator ='" & G_objService.SB_FormatSQLString(Me.strCreator) & "',"
        strSQL &= "CreateDate ='" & Format(Me.dtCreateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "ItemNameE ='" & G_objService.SB_FormatSQLString(Me.strItemNameE) & "',"
        strSQL &= "intorder =" & Me.lintorder & ","
        strSQL &= "RecruitDescE ='" & G_objService.SB_FormatSQLString(Me.strRecruitDescE) & "',"
        strSQL &= "RecruitRequirementE ='" & G_objService.SB_FormatSQLString(Me.strRecruitRequirementE) & "'"

        ' With lRecruitID 12 the statement ends with "Where RecruitID =12", so the ID must name
        ' the loaded row before an UPDATE is sent.
        strSQL &= " Where RecruitID =" & Me.lRecruitID
        Return strSQL
    End Function


    '生成一条插入借赁的SQL语句
    Public Function GetInsertSQL() As String
        ' RecruitID is left out of the column list, and SaveToDB takes the new key from
        ' DB_GetInsertID; the column names and the values below must stay in the same order.
        Dim strSQL As String = "Insert Into WXRecruit ("

        strSQL += "RecruitTitle,"
        strSQL += "RecruitDesc,"
        strSQL += "RecruitRequirement,"
        strSQL += "RecruitDate,"
        strSQL += "ValidFlag,"
        strSQL += "Creator,"
        strSQL += "CreateDate,"
        strSQL += "ItemNameE,"
        strSQL += "intorder,"
        strSQL += "RecruitDescE,"
        strSQL += "RecruitRequirementE"
        strSQL += ") Values("

        strSQL &= "'" & G_objService.SB_FormatSQLString(Me.strRecruitTitle) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(Me.strRecruitDesc) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(Me.strRecruitRequirement) & "',"
        strSQL &= "'" & Format(Me.dtRecruitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Integers are concatenated as plain digits, e.g. ValidFlag 1 becomes "1," in the value
        ' list.
        strSQL &= Me.lValidFlag & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(Me.strCreator) & "',"
        strSQL &= "'" & Format(Me.dtCreateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(Me.strItemNameE) & "',"
        strSQL &= Me.lintorder & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(Me.strRecruitDescE) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(Me.strRecruitRequirementE) & "'"

        Return strSQL & ")"
    End Function


    '清除所有数据项
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting status to New and ID to -1 makes the next SaveToDB an INSERT rather than an
        ' UPDATE.
        Me.lObjStatus = SysObjStatusConstants.ObjStatusNew

        Me.strRecruitTitle = ""
        Me.strRecruitDesc = ""
        Me.strRecruitRequirement = ""
        ' 1900-01-01 serves as the empty date; if saved unchanged it is written as '1900-01-01
        ' 00:00:00'.
        Me.dtRecruitDate = CDate("1900-01-01")
        Me.lValidFlag = 0
        Me.strCreator = ""
        Me.dtCreateDate = CDate("1900-01-01")
        Me.lRecruitID = (-1)
        Me.strItemNameE = ""
        Me.lintorder = 0
        Me.strRecruitDescE = ""
        Me.strRecruitRequirementE = ""
    End Sub

    '设置属性初值
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '根据当前数据项的状态修改对象状态
    '如不是不存在状态就是删除状态的数据项发生变化，对象状态即被设置为"修改过的"
    Private Sub ChangeObjStatus()
        ' Only Load moves to Change; a New object stays New so it is still inserted, and Change
        ' and Del are left as they are.
        Select Case Me.lObjStatus
            Case SysObjStatusConstants.ObjStatusNew
            Case SysObjStatusConstants.ObjStatusChange
            Case SysObjStatusConstants.ObjStatusLoad
                Me.lObjStatus = SysObjStatusConstants.ObjStatusChange
            Case SysObjStatusConstants.ObjStatusDel
        End Select
    End Sub

    '修改数据日志
    Private Sub ChangeLog(ByVal strCode As String, ByVal strOldVal As String, ByVal strNewVal As String)
        Dim strCodeChk As String
        ' Objects without a saved row (ID zero or less) are never logged, so edits made before the
        ' first insert leave no trace.
        If Me.lRecruitID <= 0 Then
            Return
        End If

        ' The list of watched field names is read from the system value with key 30001 on every
        ' logged change; Contains is a substring test, so a list holding only RecruitDescE also
        ' matches RecruitDesc.
        strCodeChk = G_objService.DB_GetSystemValue(30001)
        If strCodeChk.Contains(strCode) Then
            G_objService.Sys_WriteDebug("blCodeOld", strOldVal)
            G_objService.Sys_WriteDebug("blCodeNew", strNewVal)
        End If
    End Sub

End Class
