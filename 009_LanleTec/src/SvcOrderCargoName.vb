' Maps one row of the SvcOrderCargoName table, a cargo name and a remark, onto an object whose
' status field decides what SaveToDB sends to the database. A new instance starts as OBJ_NEW with
' key -1, and LoadFromDB reads a row by key and marks it OBJ_LOADED. The CargoName and Mark
' setters pass through ChangeObjStatus, so an object that was just saved (OBJ_EXIST) drops back to
' OBJ_LOADED. SaveToDB then inserts for OBJ_NEW, updates for OBJ_LOADED and does nothing for
' OBJ_EXIST. Every database call goes through G_objService, which SetService assigns only when the
' given SysServer reports a live connection.
Imports CalvoBex

Public Class SvcOrderCargoName
    Inherits SysBaseCargo
    ' ############################################################################################################################################
    ' -----------------------------------------------部门代码(SvcOrderCargoName) 开始 -----------------------------------------------
    ' ############################################################################################################################################
    ' ********************************************************************************************************************************************
    ' ----------------------------------------- 华丽的分割线 -----------------------------------------
    ' ####################################################################################################
    '  部门代码(SvcOrderCargoName)的基本操作: 定义域
    ' ####################################################################################################
    private lObjStatus as SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Set by SaveToDB and Delete on failure and never cleared on success, not even by ClearData,
    ''' so it can still hold a message from an earlier call.
    ''' </summary>
    private strErrorMsg as string
    ''' <summary>
    ''' Key of the row, with -1 meaning no row yet. LoadFromDB, CopyFromDB and Delete fall back to
    ''' it when they are called without a key.
    ''' </summary>
    private lOrderCargoNameID as integer
    private strCargoName as string
    private strMark as string

    Public Sub New()
        ' Every instance starts empty as OBJ_NEW with key -1, so a first SaveToDB issues an
        ' insert.
        Call SetDefaultNew()
    End Sub
    ' ********************************************************************************************************************************************
    ' ####################################################################################################
    '  部门代码(SvcOrderCargoName)的数据操作: 支持函数
    ' ####################################################################################################
    Public Function SetService(ByRef objSvc As SysServer) as Boolean
        ' When the server is not connected, G_objService keeps whatever it held before and False
        ' is returned.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ' ********************************************************************************************************************************************
    ' ####################################################################################################
    '  部门代码(SvcOrderCargoName)的基本操作
    ' ####################################################################################################
    '/// <summary>
    '/// 对象状态
    '/// </summary>
    Public Property ObjStatus As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
		End Get
        Set(ByVal lNewObjStatus As SysConst.SysObjStatusConstants)
            ' Assigning here bypasses ChangeObjStatus. For example, forcing OBJ_LOADED makes the
            ' next SaveToDB update the row matching the current key.
            If ( lObjStatus = lNewObjStatus ) Then Exit Property
            lObjStatus = lNewObjStatus
        End Set
    End Property
    '/// <summary>
    '/// 返回错误信息
    '/// </summary>
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
		End Get
	End Property
    ''' <summary>
    ''' Changing the key does not touch the status, so an OBJ_LOADED object given another key
    ''' updates that other row on the next save.
    ''' </summary>
    Public Property OrderCargoNameID As Integer
        Get
            Return lOrderCargoNameID
		End Get
        Set(iValue As Integer)
            lOrderCargoNameID = iValue
        End Set
    End Property
    '/// <summary>
    '/// 货物名称
    '/// </summary>
    Public Property CargoName As String
        Get
            Return strCargoName
		End Get
        Set(txNewName As String)
            ' An equal value exits early, so a no-op assignment does not demote an OBJ_EXIST
            ' object to OBJ_LOADED and cause a redundant update.
            If strCargoName = txNewName Then Exit Property
            strCargoName = txNewName
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 备注
    '/// </summary>
    Public Property Mark As String
        Get
            Return strMark
		End Get
        Set(txNewMark As String)
            If strMark = txNewMark Then Exit Property
            strMark = txNewMark
            Call ChangeObjStatus()
        End Set
    End Property
    ' ********************************************************************************************************************************************
    ' ####################################################################################################
    '  部门代码(SvcOrderCargoName)的数据操作: 主要函数
    ' ####################################################################################################
    '/// <summary>
    '/// 从数据库中加载数据
    '/// </summary>
    Public function LoadFromDB(Optional ByVal lKey as integer=-1) as boolean
        ' A negative argument, including the default -1, falls back to the current key. If that is
        ' also negative, nothing is read and the object is left untouched.
        if lKey<0 then lKey= lOrderCargoNameID
        if lKey<0 then LoadFromDB = False : exit function 
        ' On success the fields come from the row and the status becomes OBJ_LOADED, so a later
        ' SaveToDB updates that row. On failure ClearData wipes any fields set before the read
        ' failed and resets the key and status.
        if LoadDataFromDB(lKey) then
            lOrderCargoNameID= lKey
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_LOADED
            LoadFromDB = True
        Else
            call ClearData()
            LoadFromDB = False
        End If
    End Function
    '/// <summary>
    '/// 从数据库复制数据到当前对象
    '/// </summary>
    Public function CopyFromDB(Optional ByVal lKey as integer=-1) as boolean
        if lKey<0 then lKey= lOrderCargoNameID
        if lKey<0 then CopyFromDB = False : exit function 
        ' Right after a save the fields already match the row, so it is not read again. As on the
        ' reload path, the key is dropped and the next SaveToDB inserts a copy.
        if lKey = lOrderCargoNameID and lObjStatus = SysConst.SysObjStatusConstants.OBJ_EXIST then
            lOrderCargoNameID= -1
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            ' Example: CopyFromDB(5) on a fresh object reads row 5, then sets the key to -1 and
            ' the status to OBJ_NEW, so SaveToDB inserts a second row with the same values. A
            ' failed read leaves the object cleared.
            if LoadFromDB( lKey) then
                ' 设置为新增状态
                lOrderCargoNameID= -1
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function
    '/// <summary>
    '/// 保存到数据库
    '/// </summary>
    Public Function SaveToDB () As Boolean
        ' The status alone picks the action. OBJ_NEW inserts, OBJ_LOADED updates by the current
        ' key, and OBJ_EXIST does nothing. Any other status, OBJ_MODIFY included, fails with a
        ' message. The status changes only when an insert or update succeeds.
        Dim strSQL as string = string.Empty
        
        Try
            Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OBJ_NEW
                strSQL = GetInsertSQL()
                ' The returned ID overwrites the key even when it is not positive. A failed insert
                ' therefore leaves that value as the key and the status at OBJ_NEW, so retrying
                ' SaveToDB inserts again.
                lOrderCargoNameID = G_objService.DB_GetInsertID(strSQL, False)
                If lOrderCargoNameID > 0 Then
                    lObjStatus = SysConst.SysObjStatusConstants.OBJ_EXIST
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    SaveToDB = False
                End If
            Case SysConst.SysObjStatusConstants.OBJ_LOADED
                 'Update原来的信息
                strSQL = GetUpdateSQL()
                ' On success the object becomes OBJ_EXIST, so a second SaveToDB with no edits
                ' sends nothing.
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysConst.SysObjStatusConstants.OBJ_EXIST
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    SaveToDB = False
                End If
            Case SysConst.SysObjStatusConstants.OBJ_EXIST
                 '已经存在的记录，不进行处理
                SaveToDB = True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                SaveToDB = False
		    End Select
        Catch ex As Exception
		    ' Exceptions from building or running the statement become a False result, with the
		    ' exception text in ErrorMessage.
		    strErrorMsg = ex.Message
            SaveToDB = False
		End Try
    End Function
    '/// <summary>
    '/// 从数据库中删除一条记录
    '/// </summary>
    '/// <param name="lKey">删除记录关键字，如果</param>
    Public Function Delete ( Optional ByVal lKey As Integer = -1 ) As Boolean
        Dim strSQL as string = string.Empty
        
        ' Same fallback as LoadFromDB: the default -1 means the current row.
        If lKey < 0 Then lKey = lOrderCargoNameID
        If lKey < 0 Then
            strErrorMsg="请输入删除编号!"
            Return False
        End If

        ' The row is read first, so a key with no row fails before any delete is sent. The read
        ' also overwrites this object's name and remark with the stored values, even when a
        ' different key was passed.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg="LoadDataFromDB错误!"
            Return False
        End If

        strSQL="Delete From SvcOrderCargoName Where OrderCargoNameID= " & lKey
        Try
            ' After a successful delete the object is reset to an empty OBJ_NEW object with key
            ' -1, whichever key was deleted.
            If G_objService.DB_ExecUpdateSQL( strSQL, False ) Then
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
                Call ClearData()
				Return True
			Else
		        strErrorMsg="删除数据错误!"
				Return False
			End If
        Catch ex As Exception
		    strErrorMsg = ex.Message
			Return False
		End Try
    End Function
    '/// <summary>
    '/// 从数据库中加载数据
    '/// </summary>
    Private Function LoadDataFromDB ( lKey as integer ) as Boolean
        Dim rsTemp as DataTable

        Try
            ' A null table or zero rows returns False before any field changes. Otherwise only the
            ' first row is read.
            rsTemp = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderCargoName Where OrderCargoNameID= " & lKey, False)
            If rsTemp Is Nothing Then Return False
            If rsTemp.Rows.Count = 0 Then Return False
            With rsTemp
                ' Stored values pass through SB_MyTrim. The key and status are left for the caller
                ' to set.
                strCargoName=    G_objService.SB_MyTrim(rsTemp.Rows(0).Item("CargoName"))
                strMark=    G_objService.SB_MyTrim(rsTemp.Rows(0).Item("Mark"))
            End With
            LoadDataFromDB=True
        Catch ex As Exception
		    ' Failures are logged through Sys_WriteDebug and not put in ErrorMessage, so
		    ' LoadFromDB callers see only False.
		    G_objService.Sys_WriteDebug("SvcOrderCargoName.LoadDataFromDB", ex.Message)
            LoadDataFromDB=False
		End Try
    End Function
    '/// <summary>
    '/// 得到修改操作的SQL语句
    '/// </summary>
    Public Function GetUpdateSQL ( ) as string
        Dim strSQL as string

        ' Text values go through SB_FormatSQLString inside single quotes, while the key is
        ' appended unquoted. For example, key 7 ends the statement with Where OrderCargoNameID =7.
        strSQL= "Update SvcOrderCargoName Set " 
        strSQL += "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL += "Mark ='" & G_objService.SB_FormatSQLString(strMark) & "'"
        strSQL += " Where OrderCargoNameID =" & lOrderCargoNameID
        GetUpdateSQL = strSQL
    End Function
    '/// <summary>
    '/// 得到插入数据操作的SQL语句
    '/// </summary>
    Public Function GetInsertSQL ( ) as string
        Dim strSQL as string

        ' The key column is left out so the database assigns it, and SaveToDB reads it back
        ' through DB_GetInsertID. The column list and the value list must stay in the same order.
        strSQL = "Insert Into SvcOrderCargoName ("
        strSQL += "CargoName,"
        strSQL += "Mark"
        strSQL += ") Values("
        strSQL += "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strMark) & "'"
        strSQL += ")"
        GetInsertSQL = strSQL
    End Function
    '/// <summary>
    '/// 清空数据
    '/// </summary>
    '/// <param name="bCopy">=True, 复制状态 =False Free状态</param>
    Public Sub ClearData ( Optional ByVal bCopy As Boolean = False ) 
        ' Also serves as the failure path of LoadFromDB and the reset after Delete. The bCopy
        ' argument does not change what is reset.
        lObjStatus =  SysConst.SysObjStatusConstants.OBJ_NEW
        lOrderCargoNameID=    -1
        strCargoName=    ""
        strMark=    ""
    End Sub
    '/// <summary>
    '/// 设置为缺省的对象状态
    '/// </summary>
    Private Sub SetDefaultNew
        Call ClearData(False)
    End Sub
    '/// <summary>
    '/// 修改对象的状态
    '/// </summary>
    Private Sub ChangeObjStatus ()
        ' Keeps the status in step with edits. OBJ_NEW stays new so the edit is inserted,
        ' OBJ_LOADED stays pending an update, and OBJ_EXIST becomes OBJ_LOADED so the change gets
        ' written. OBJ_MODIFY is left as is, and SaveToDB rejects it. Example: load, then save
        ' (OBJ_EXIST), set CargoName, and save again, which sends a second update.
        Select Case lObjStatus
        Case SysConst.SysObjStatusConstants.OBJ_NEW
            ' 不做任何事情
            Exit Sub
        Case SysConst.SysObjStatusConstants.OBJ_LOADED
            ' 已经修改
        Case SysConst.SysObjStatusConstants.OBJ_EXIST
            ' 已经保存，说明正在修改
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_LOADED
        Case SysConst.SysObjStatusConstants.OBJ_MODIFY
            ' 继续修改
        End Select
    End Sub
    ' -----------------------------------------------部门代码(SvcOrderCargoName) 结束 -----------------------------------------------
    ' ############################################################################################################################################
End Class
