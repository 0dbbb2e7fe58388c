' Maps one row of the SvcOrderContainer table onto an object. The row holds a type number, a
' count, container, seal and EIR codes, a status number, and several integer ID fields. The
' object's status field drives saving: OBJ_NEW is inserted, OBJ_LOADED is updated and OBJ_EXIST is
' left alone. LoadFromDB and Delete read the row through LoadDataFromDB, which converts numeric
' columns with SB_MyVal and CInt and passes text through SB_MyTrim. The data setters report real
' changes to ChangeObjStatus. GetInsertSQL and GetUpdateSQL build literal statements from the
' current fields, which SaveToDB runs through G_objService.
Imports CalvoBex

Public Class SvcOrderContainer
    Inherits SysBaseCargo
    ' ############################################################################################################################################
    ' -----------------------------------------------部门代码(SvcOrderContainer) 开始 -----------------------------------------------
    ' ############################################################################################################################################
    ' ********************************************************************************************************************************************
    ' ----------------------------------------- 华丽的分割线 -----------------------------------------
    ' ####################################################################################################
    '  部门代码(SvcOrderContainer)的基本操作: 定义域
    ' ####################################################################################################
    private lObjStatus as SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Set by SaveToDB and Delete on failure and never cleared on success, not even by ClearData,
    ''' so it can hold a stale message.
    ''' </summary>
    private strErrorMsg as string
    ''' <summary>
    ''' Key of the row, with -1 meaning no row yet. LoadFromDB, CopyFromDB and Delete fall back to
    ''' it when called without a key.
    ''' </summary>
    private lOrderContainerID as integer
    ''' <summary>
    ''' ClearData sets every integer ID field to -1 and sets lContainerCount and lStatusCon to 0. An
    ''' untouched field is therefore written as -1 or 0, not left out of the statement.
    ''' </summary>
    private lOrderBillID as integer
    private strContainerTypeNo as string
    private lContainerCount as integer
    private strContainerCode as string
    private strSealCode as string
    private lHBillID as integer
    private lConBillID as integer
    private lTrkCarBillID as integer
    private lTruckBillID as integer
    private lConMConID as integer
    private strEIRCode as string
    private lStatusCon as integer
    private lInMainID as integer
    private lOutPreMainID as integer

    Public Sub New()
        ' Every instance starts empty as OBJ_NEW with key -1, so a first SaveToDB inserts.
        Call SetDefaultNew()
    End Sub
    ' ********************************************************************************************************************************************
    ' ####################################################################################################
    '  部门代码(SvcOrderContainer)的数据操作: 支持函数
    ' ####################################################################################################
    Public Function SetService(ByRef objSvc As SysServer) as Boolean
        ' When the server is not connected, G_objService keeps its previous value and False is
        ' returned.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ' ********************************************************************************************************************************************
    ' ####################################################################################################
    '  部门代码(SvcOrderContainer)的基本操作
    ' ####################################################################################################
    '/// <summary>
    '/// 对象状态
    '/// </summary>
    Public Property ObjStatus As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
		End Get
        Set(ByVal lNewObjStatus As SysConst.SysObjStatusConstants)
            ' Direct assignment bypasses ChangeObjStatus. Forcing OBJ_LOADED, for example, makes
            ' the next SaveToDB update the row matching the current key.
            If lObjStatus = lNewObjStatus Then Exit Property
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
    ''' The key setter does not touch the status, so giving an OBJ_LOADED object another key makes
    ''' the next save update that other row.
    ''' </summary>
    Public Property OrderContainerID As Integer
        Get
            Return lOrderContainerID
		End Get
        Set(iValue As Integer)
            lOrderContainerID = iValue
        End Set
    End Property
    '/// <summary>
    '/// 计费单
    '/// </summary>
    Public Property OrderBillID As Integer
        Get
            Return lOrderBillID
		End Get
        Set(lNewBillID As Integer)
            ' An equal value exits before ChangeObjStatus, so only a real change can demote an
            ' OBJ_EXIST object and cause another update.
            If lOrderBillID = lNewBillID Then Exit Property
            lOrderBillID = lNewBillID
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 集装箱类型
    '/// </summary>
    Public Property ContainerTypeNo As String
        Get
            Return strContainerTypeNo
		End Get
        Set(txNewTypeNo As String)
            ' The VB = operator treats Nothing and an empty string as equal, so assigning Nothing
            ' over "" counts as no change and the status stays as it was.
            If strContainerTypeNo = txNewTypeNo Then Exit Property
            strContainerTypeNo = txNewTypeNo
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 箱量
    '/// </summary>
    Public Property ContainerCount As Integer
        Get
            Return lContainerCount
		End Get
        Set(lNewValue As Integer)
            ' Any Integer is accepted and written into the row as is.
            If lContainerCount = lNewValue Then Exit Property
            lContainerCount = lNewValue
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 箱号
    '/// </summary>
    Public Property ContainerCode As String
        Get
            Return strContainerCode
		End Get
        Set(txNewCode As String)
            If strContainerCode = txNewCode Then Exit Property
            strContainerCode = txNewCode
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 铅封号
    '/// </summary>
    Public Property SealCode As String
        Get
            Return strSealCode
		End Get
        Set(txNewCode As String)
            If strSealCode = txNewCode Then Exit Property
            strSealCode = txNewCode
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 货物编号
    '/// </summary>
    Public Property HBillID As Integer
        Get
            Return lHBillID
		End Get
        Set(lNewBillID As Integer)
            ' The cleared value is -1, and assigning -1 to a cleared object is a no-op.
            If lHBillID = lNewBillID Then Exit Property
            lHBillID = lNewBillID
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 货物编号
    '/// </summary>
    Public Property ConBillID As Integer
        Get
            Return lConBillID
		End Get
        Set(lNewBillID As Integer)
            If lConBillID = lNewBillID Then Exit Property
            lConBillID = lNewBillID
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 货物编号
    '/// </summary>
    Public Property TrkCarBillID As Integer
        Get
            Return lTrkCarBillID
		End Get
        Set(lNewBillID As Integer)
            If lTrkCarBillID = lNewBillID Then Exit Property
            lTrkCarBillID = lNewBillID
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 车辆单
    '/// </summary>
    Public Property TruckBillID As Integer
        Get
            Return lTruckBillID
		End Get
        Set(lNewBillID As Integer)
            If lTruckBillID = lNewBillID Then Exit Property
            lTruckBillID = lNewBillID
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 物料编号
    '/// </summary>
    Public Property ConMConID As Integer
        Get
            Return lConMConID
		End Get
        Set(lNewBillID As Integer)
            If lConMConID = lNewBillID Then Exit Property
            lConMConID = lNewBillID
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// EIR码
    '/// </summary>
    Public Property EIRCode As String
        Get
            Return strEIRCode
		End Get
        Set(txNewCode As String)
            If strEIRCode = txNewCode Then Exit Property
            strEIRCode = txNewCode
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 箱状态
    '/// </summary>
    Public Property StatusCon As Integer
        Get
            Return lStatusCon
		End Get
        Set(lNewValue As Integer)
            If lStatusCon = lNewValue Then Exit Property
            lStatusCon = lNewValue
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 入主单
    '/// </summary>
    Public Property InMainID As Integer
        Get
            Return lInMainID
		End Get
        Set(lNewBillID As Integer)
            ' Same change check as the other setters. -1 is the cleared value, and any value is
            ' written as given.
            If lInMainID=lNewBillID then Exit Property
            lInMainID= lNewBillID
            Call ChangeObjStatus()
        End Set
    End Property
    '/// <summary>
    '/// 出主单
    '/// </summary>
    Public Property OutPreMainID As Integer
        Get
            Return lOutPreMainID
		End Get
        Set(lNewBillID As Integer)
            If lOutPreMainID=lNewBillID then Exit Property
            lOutPreMainID= lNewBillID
            Call ChangeObjStatus()
        End Set
    End Property
    ' ********************************************************************************************************************************************
    ' ####################################################################################################
    '  部门代码(SvcOrderContainer)的数据操作: 主要函数
    ' ####################################################################################################
    Public function LoadFromDB(Optional ByVal lKey as integer=-1) as boolean
        ' A negative argument, including the default -1, falls back to the current key. If that is
        ' also negative, nothing is read and the object is untouched.
        if lKey<0 then lKey= lOrderContainerID
        if lKey<0 then LoadFromDB = False : exit function 
        ' On success the fields come from the row and the status becomes OBJ_LOADED. On failure
        ' ClearData wipes any fields set before the read failed, along with the key and status.
        if LoadDataFromDB(lKey) then
            lOrderContainerID= lKey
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
        if lKey<0 then lKey= lOrderContainerID
        ' Without a usable key this returns False before the object changes.
        if lKey<0 then CopyFromDB = False : exit function 
        ' Right after a save the fields already match the row, so it is not read again. As on the
        ' reload path, the key is dropped and the status flips to OBJ_NEW.
        if lKey = lOrderContainerID and lObjStatus = SysConst.SysObjStatusConstants.OBJ_EXIST then
            lOrderContainerID= -1
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            ' Example: CopyFromDB(9) on a fresh object reads row 9, then sets the key to -1 and
            ' the status to OBJ_NEW. The next SaveToDB then inserts a new row carrying row 9's
            ' values, including its ID fields.
            if LoadFromDB( lKey) then
                ' 设置为新增状态
                lOrderContainerID= -1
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
        Dim strSQL as string = string.Empty
        
        Try
            ' The status alone picks the action. OBJ_NEW inserts and OBJ_LOADED updates by the
            ' current key. OBJ_EXIST sends nothing, and any other status, OBJ_MODIFY included,
            ' fails with a message.
            Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OBJ_NEW
                strSQL = GetInsertSQL()
                ' The returned ID replaces the key even when it is not positive. A failed insert
                ' therefore leaves that value as the key and keeps OBJ_NEW, so a retry inserts
                ' again.
                lOrderContainerID = G_objService.DB_GetInsertID(strSQL, False)
                If lOrderContainerID > 0 Then
                    lObjStatus = SysConst.SysObjStatusConstants.OBJ_EXIST
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    SaveToDB = False
                End If
            Case SysConst.SysObjStatusConstants.OBJ_LOADED
                 'Update原来的信息
                strSQL = GetUpdateSQL()
                ' On success the object becomes OBJ_EXIST, so saving again without edits sends
                ' nothing.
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
		    ' Exceptions from building or running the statement become False, with the exception
		    ' text in ErrorMessage.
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
        If lKey < 0 Then lKey = lOrderContainerID
        If lKey < 0 Then
            strErrorMsg="请输入删除编号!"
            Return False
        End If

        ' The row is read first, so a missing key fails before any delete is sent. The read also
        ' overwrites every data field of this object, even when a different key was passed.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg="LoadDataFromDB错误!"
            Return False
        End If

        strSQL="Delete From SvcOrderContainer Where OrderContainerID= " & lKey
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
            ' 先查询主要的数据信息
            rsTemp = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderContainer Where OrderContainerID= " & lKey, False)
            ' A null table or zero rows returns False before any field changes. Otherwise only the
            ' first row is read.
            If rsTemp Is Nothing Then Return False
            If rsTemp.Rows.Count = 0 Then Return False
            With rsTemp
                ' Numeric columns pass through SB_MyVal and then CInt. CInt rounds a fractional
                ' value to the nearest integer, halves to even, and throws OverflowException
                ' outside the Integer range, which the Catch turns into a logged False.
                lOrderBillID= CInt(G_objService.SB_MyVal(rsTemp.Rows(0).Item("OrderBillID")))
                ' Text columns pass through SB_MyTrim before storing.
                strContainerTypeNo=    G_objService.SB_MyTrim(rsTemp.Rows(0).Item("ContainerTypeNo"))
                lContainerCount= CInt(G_objService.SB_MyVal(rsTemp.Rows(0).Item("ContainerCount")))
                strContainerCode=    G_objService.SB_MyTrim(rsTemp.Rows(0).Item("ContainerCode"))
                strSealCode=    G_objService.SB_MyTrim(rsTemp.Rows(0).Item("SealCode"))
                lHBillID= CInt(G_objService.SB_MyVal(rsTemp.Rows(0).Item("HBillID")))
                lConBillID= CInt(G_objService.SB_MyVal(rsTemp.Rows(0).Item("ConBillID")))
                lTrkCarBillID= CInt(G_objService.SB_MyVal(rsTemp.Rows(0).Item("TrkCarBillID")))
                lTruckBillID= CInt(G_objService.SB_MyVal(rsTemp.Rows(0).Item("TruckBillID")))
                lConMConID= CInt(G_objService.SB_MyVal(rsTemp.Rows(0).Item("ConMConID")))
                strEIRCode=    G_objService.SB_MyTrim(rsTemp.Rows(0).Item("EIRCode"))
                lStatusCon= CInt(G_objService.SB_MyVal(rsTemp.Rows(0).Item("StatusCon")))
                lInMainID= CInt(G_objService.SB_MyVal(rsTemp.Rows(0).Item("InMainID")))
                lOutPreMainID= CInt(G_objService.SB_MyVal(rsTemp.Rows(0).Item("OutPreMainID")))
            End With
            ' The key and status are set by the caller, not here.
            LoadDataFromDB=True
        Catch ex As Exception
		    ' Failures go to Sys_WriteDebug and not to ErrorMessage, so LoadFromDB and Delete
		    ' report only a generic result.
		    G_objService.Sys_WriteDebug("SvcOrderContainer.LoadDataFromDB", ex.Message)
            LoadDataFromDB=False
		End Try
    End Function
    '/// <summary>
    '/// 得到修改操作的SQL语句
    '/// </summary>
    Public Function GetUpdateSQL ( ) as string
        Dim strSQL as string

        ' Integers are appended unquoted, and text goes through SB_FormatSQLString inside single
        ' quotes. With cleared fields OrderBillID goes out as OrderBillID =-1 and ContainerCount
        ' as ContainerCount =0. The WHERE clause uses the current key, so OrderContainerID decides
        ' which row changes.
        strSQL= "Update SvcOrderContainer Set " 
        strSQL += "OrderBillID =" & lOrderBillID & ","
        strSQL += "ContainerTypeNo ='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL += "ContainerCount =" & lContainerCount & ","
        strSQL += "ContainerCode ='" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL += "SealCode ='" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strSQL += "HBillID =" & lHBillID & ","
        strSQL += "ConBillID =" & lConBillID & ","
        strSQL += "TrkCarBillID =" & lTrkCarBillID & ","
        strSQL += "TruckBillID =" & lTruckBillID & ","
        strSQL += "ConMConID =" & lConMConID & ","
        strSQL += "EIRCode ='" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        strSQL += "StatusCon =" & lStatusCon & ","
        strSQL += "InMainID =" & lInMainID & ","
        ' The last assignment has no trailing comma, so a column added after it needs a comma here
        ' first.
        strSQL += "OutPreMainID =" & lOutPreMainID & ""
        strSQL += " Where OrderContainerID =" & lOrderContainerID
        GetUpdateSQL = strSQL
    End Function
    '/// <summary>
    '/// 得到插入数据操作的SQL语句
    '/// </summary>
    Public Function GetInsertSQL ( ) as string
        Dim strSQL as string

        ' The key column is omitted so the database assigns it, and SaveToDB reads it back through
        ' DB_GetInsertID. The fourteen columns listed here must match the fourteen values below in
        ' the same order.
        strSQL = "Insert Into SvcOrderContainer ("
        strSQL += "OrderBillID,"
        strSQL += "ContainerTypeNo,"
        strSQL += "ContainerCount,"
        strSQL += "ContainerCode,"
        strSQL += "SealCode,"
        strSQL += "HBillID,"
        strSQL += "ConBillID,"
        strSQL += "TrkCarBillID,"
        strSQL += "TruckBillID,"
        strSQL += "ConMConID,"
        strSQL += "EIRCode,"
        strSQL += "StatusCon,"
        strSQL += "InMainID,"
        strSQL += "OutPreMainID"
        strSQL += ") Values("
        ' For a freshly cleared object the numeric values go out as -1 for each ID field and 0 for
        ' ContainerCount and StatusCon.
        strSQL += lOrderBillID & ","
        strSQL += "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL += lContainerCount & ","
        strSQL += "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strSQL += lHBillID & ","
        strSQL += lConBillID & ","
        strSQL += lTrkCarBillID & ","
        strSQL += lTruckBillID & ","
        strSQL += lConMConID & ","
        strSQL += "'" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        strSQL += lStatusCon & ","
        strSQL += lInMainID & ","
        strSQL += lOutPreMainID & ""
        strSQL += ")"
        GetInsertSQL = strSQL
    End Function
    '/// <summary>
    '/// 清空数据
    '/// </summary>
    '/// <param name="bCopy">=True, 复制状态 =False Free状态</param>
    Public Sub ClearData ( Optional ByVal bCopy As Boolean = False ) 
        ' Serves as the failure path of LoadFromDB and the reset after Delete. The bCopy argument
        ' does not change what is reset.
        lObjStatus =  SysConst.SysObjStatusConstants.OBJ_NEW
        lOrderContainerID=    -1
        lOrderBillID=    -1
        strContainerTypeNo=    ""
        lContainerCount=    0
        strContainerCode=    ""
        strSealCode=    ""
        lHBillID=    -1
        lConBillID=    -1
        lTrkCarBillID=    -1
        lTruckBillID=    -1
        lConMConID=    -1
        strEIRCode=    ""
        lStatusCon=    0
        lInMainID=    -1
        lOutPreMainID=    -1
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
        ' OBJ_LOADED stays pending an update, and OBJ_EXIST becomes OBJ_LOADED so the change is
        ' written. OBJ_MODIFY is left as is, and SaveToDB rejects it. Example: load, then save
        ' (OBJ_EXIST), set SealCode, and save again, which sends a second update.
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
    ' -----------------------------------------------部门代码(SvcOrderContainer) 结束 -----------------------------------------------
    ' ############################################################################################################################################
End Class
