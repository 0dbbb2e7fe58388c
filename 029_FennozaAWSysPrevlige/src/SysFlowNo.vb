' Holds one row of the SysFlowNo table in memory, with a private field and a property for each
' column, and tracks whether that row must be inserted, updated or left alone. The constructor
' runs ClearData, so a new object starts with default values and the NEEDINSERT status. LoadFromDB
' reads a row through LoadDataFromDB and marks the object unchanged. A property setter that
' changes a value moves an unchanged object to NEEDUPDATE through ChangeObjStatus. SaveToDB then
' picks GetInsertSQL or GetUpdateSQL by status, and all database access goes through the service
' that SetService stores in G_objService.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB

Public Class SysFlowNo 
    Inherits SysBaseCargo

    ' 对象状态
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text builds up. Fixed messages such as the no-connection text replace the content,
    ''' then each error handler appends ErrorToString(). Nothing in this class sets it back to
    ''' empty, so after two failed calls ErrorMessage can hold text from both.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. A negative value means no key, and then LoadFromDB, CopyFromDB and
    ''' Delete refuse to act unless they are given an explicit key. ClearData sets it to 0 and
    ''' CopyFromDB sets it to -1.
    ''' </summary>
    Private lFlowNoIndex As Integer 				' 流水号ID
    Private strConstHead1 As String 				' 常数头1
    Private strConstHead2 As String 				' 常数头2
    Private strConstHead3 As String 				' 常数头3
    Private lFlowNoLength As Integer 				' 流水号长度
    Private strDescription As String 				' 说明
    Private lIntervalType As Integer 				' 重置间隔 0.不重置;1.年;2.月;3.日.
    Private dtSetDate As Date 					' 设定日期基础
    Private lDateFormatType As Integer 				' 日期格式 0.无日期;1.YYYY;2.YY;3.YYMM;4.YYMMDD.
    Private dtLatestDate As Date 				' 最近一次使用日期
    ''' <summary>
    ''' Only read, stored and written back. No method in this class advances it; the property setter
    ''' is the only way to change it in memory.
    ''' </summary>
    Private lCurrentCount As Integer 				' 目前累计流水数
    ''' <summary>
    ''' The ten FlowIndex fields are carried as plain integers. This class loads and saves them but
    ''' never interprets their values.
    ''' </summary>
    Private lFlowIndex1 As Integer 				' 0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Private lFlowIndex2 As Integer 				' 0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Private lFlowIndex3 As Integer 				' 0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Private lFlowIndex4 As Integer 				' 0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Private lFlowIndex5 As Integer 				' 0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Private lFlowIndex6 As Integer 				' 0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Private lFlowIndex7 As Integer 				' 0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Private lValidFlag As Integer 				' 有效否
    Private lFlowIndex8 As Integer 				' 0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Private lFlowIndex9 As Integer 				' 0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Private lFlowIndex10 As Integer 				' 0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Private lStepCount As Integer 				' 号码间隔数
    ''' <summary>
    ''' Loaded and saved like the other columns; ClearData sets it to 0.
    ''' </summary>
    Private lBackFlag As Integer

    ''' <summary>
    ''' Because of SetDefaultNew, a first SaveToDB on a new object issues an INSERT.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' 默认值
        SetDefaultNew()
    End Sub

    ' ************************************************************
    ' 功能：设定服务
    ' 传入：服务对象
    ' 传出：True / False
    ' ************************************************************
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the status directly, without ChangeObjStatus, so a caller can force any
    ''' state. For example, setting NOCHOG makes the next SaveToDB return True without issuing SQL.
    ''' </summary>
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
    '* 属性名称：ErrorMessage
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '* 属性名称：FlowNoIndex  ID
    Public Property FlowNoIndex() As Integer
        Get
            FlowNoIndex = lFlowNoIndex
        End Get
        Set(ByVal Value As Integer)
            lFlowNoIndex = Value
        End Set
    End Property
    '* 属性名称：ConstHead1  常数头1
    Public Property ConstHead1() As String
        Get
            ConstHead1 = strConstHead1
        End Get
        Set(ByVal Value As String)
            If strConstHead1 <> Value Then
                strConstHead1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：ConstHead2  常数头2
    Public Property ConstHead2() As String
        Get
            ConstHead2 = strConstHead2
        End Get
        Set(ByVal Value As String)
            If strConstHead2 <> Value Then
                strConstHead2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：ConstHead3  常数头3
    Public Property ConstHead3() As String
        Get
            ConstHead3 = strConstHead3
        End Get
        Set(ByVal Value As String)
            If strConstHead3 <> Value Then
                strConstHead3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowNoLength  流水号长度
    Public Property FlowNoLength() As Integer
        Get
            FlowNoLength = lFlowNoLength
        End Get
        Set(ByVal Value As Integer)
            If lFlowNoLength <> Value Then
                lFlowNoLength = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：Description  说明
    Public Property Description() As String
        Get
            Description = strDescription
        End Get
        Set(ByVal Value As String)
            If strDescription <> Value Then
                strDescription = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：IntervalType  重置间隔 0.不重置;1.年;2.月;3.日.
    Public Property IntervalType() As Integer
        Get
            IntervalType = lIntervalType
        End Get
        Set(ByVal Value As Integer)
            If lIntervalType <> Value Then
                lIntervalType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：SetDate  设定日期基础
    Public Property SetDate() As Date
        Get
            SetDate = dtSetDate
        End Get
        Set(ByVal Value As Date)
            If dtSetDate <> Value Then
                dtSetDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：DateFormatType  日期格式 0.无日期;1.YYYY;2.YY;3.YYMM;4.YYMMDD.
    Public Property DateFormatType() As Integer
        Get
            DateFormatType = lDateFormatType
        End Get
        Set(ByVal Value As Integer)
            If lDateFormatType <> Value Then
                lDateFormatType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：LatestDate  最近一次使用日期
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：CurrentCount  目前累计流水数
    Public Property CurrentCount() As Integer
        Get
            CurrentCount = lCurrentCount
        End Get
        Set(ByVal Value As Integer)
            If lCurrentCount <> Value Then
                lCurrentCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowIndex1  0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Public Property FlowIndex1() As Integer
        Get
            FlowIndex1 = lFlowIndex1
        End Get
        Set(ByVal Value As Integer)
            If lFlowIndex1 <> Value Then
                lFlowIndex1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowIndex2  0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Public Property FlowIndex2() As Integer
        Get
            FlowIndex2 = lFlowIndex2
        End Get
        Set(ByVal Value As Integer)
            If lFlowIndex2 <> Value Then
                lFlowIndex2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowIndex3  0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Public Property FlowIndex3() As Integer
        Get
            FlowIndex3 = lFlowIndex3
        End Get
        Set(ByVal Value As Integer)
            If lFlowIndex3 <> Value Then
                lFlowIndex3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowIndex4  0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Public Property FlowIndex4() As Integer
        Get
            FlowIndex4 = lFlowIndex4
        End Get
        Set(ByVal Value As Integer)
            If lFlowIndex4 <> Value Then
                lFlowIndex4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowIndex5  0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Public Property FlowIndex5() As Integer
        Get
            FlowIndex5 = lFlowIndex5
        End Get
        Set(ByVal Value As Integer)
            If lFlowIndex5 <> Value Then
                lFlowIndex5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowIndex6  0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Public Property FlowIndex6() As Integer
        Get
            FlowIndex6 = lFlowIndex6
        End Get
        Set(ByVal Value As Integer)
            If lFlowIndex6 <> Value Then
                lFlowIndex6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowIndex7  0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Public Property FlowIndex7() As Integer
        Get
            FlowIndex7 = lFlowIndex7
        End Get
        Set(ByVal Value As Integer)
            If lFlowIndex7 <> Value Then
                lFlowIndex7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：ValidFlag  有效否
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowIndex8  0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Public Property FlowIndex8() As Integer
        Get
            FlowIndex8 = lFlowIndex8
        End Get
        Set(ByVal Value As Integer)
            If lFlowIndex8 <> Value Then
                lFlowIndex8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowIndex9  0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Public Property FlowIndex9() As Integer
        Get
            FlowIndex9 = lFlowIndex9
        End Get
        Set(ByVal Value As Integer)
            If lFlowIndex9 <> Value Then
                lFlowIndex9 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：FlowIndex10  0.不用 1.常数头1;2.常数头2;3.常数头3;4.流水号
    Public Property FlowIndex10() As Integer
        Get
            FlowIndex10 = lFlowIndex10
        End Get
        Set(ByVal Value As Integer)
            If lFlowIndex10 <> Value Then
                lFlowIndex10 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：StepCount  号码间隔数
    Public Property StepCount() As Integer
        Get
            StepCount = lStepCount
        End Get
        Set(ByVal Value As Integer)
            If lStepCount <> Value Then
                lStepCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '* 属性名称：BackFlag
    Public Property BackFlag() As Integer
        Get
            BackFlag = lBackFlag
        End Get
        Set(ByVal Value As Integer)
            If lBackFlag <> Value Then
                lBackFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '* 公式名称 : LoadFromDB  从数据库中加载信息
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Runtime errors below, and the explicit GoTo jumps, all end in LoadFromDB_Err.
        On Error GoTo LoadFromDB_Err

        ' A negative key means "use the held key". If that is negative too, as after CopyFromDB,
        ' nothing is loaded.
        If lKey < 0 Then lKey = lFlowNoIndex
        ' This early exit changes neither strErrorMsg nor the fields, unlike the failure paths
        ' further down.
        If lKey < 0 Then LoadFromDB = False : Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' 加载数据
            If Not LoadDataFromDB(lKey) Then
                GoTo LoadFromDB_Err
            End If
            ' The key is taken only after a successful read. If row 7 is missing, LoadFromDB(7)
            ' goes to the handler, and ClearData leaves the key at 0, not 7.
            lFlowNoIndex = lKey

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_Err
        End If
        ' Reached only on success, because every other path jumps to the handler. It marks the
        ' values just read as matching the table.
        lObjStatus = SysObjStatusConstants.CONST_OBJSTATUS_NOCHOG

        Exit Function
LoadFromDB_Err:
        ' Resets every field, including the key to 0, and sets NEEDINSERT. A SaveToDB after a
        ' failed load would therefore insert the defaults.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    '* 功能说明 : CopyFromDB  从数据库中加载信息
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lFlowNoIndex
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lFlowNoIndex And (lObjStatus = SysObjStatusConstants.CONST_OBJSTATUS_NOCHOG) Then
            lFlowNoIndex = -1
            lObjStatus = SysObjStatusConstants.CONST_OBJSTATUS_NEEDINSERT
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lFlowNoIndex = -1
            lObjStatus = SysObjStatusConstants.CONST_OBJSTATUS_NEEDINSERT
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    '* 公式名称 : SaveToDB  保存数据到数据库中
    Public Function SaveToDB() As Boolean
        On Error GoTo SaveToDB_Err

        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            ' NEEDDELETE has no case of its own, so it ends in Case Else with the status error.
            ' Rows are removed through Delete instead.
            Select Case lObjStatus
                Case SysObjStatusConstants.CONST_OBJSTATUS_NEEDINSERT	' 要插入
                    strSQL = GetInsertSQL()
                    ' FlowNoIndex is entered, not an identity: the insert's own result tells success.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.CONST_OBJSTATUS_NOCHOG
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDB_Err
                    End If
                Case SysObjStatusConstants.CONST_OBJSTATUS_NEEDUPDATE		' 要更新
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.CONST_OBJSTATUS_NOCHOG
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDB_Err
                    End If
                ' Nothing is pending, so it returns True with no SQL sent.
                Case SysObjStatusConstants.CONST_OBJSTATUS_NOCHOG
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDB_Err
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDB_Err
        End If
        Exit Function
SaveToDB_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    '* 公式名称 : Delete  删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo Delete_Err

        If lKey < 0 Then lKey = lFlowNoIndex
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' Key 12 gives "Delete From SysFlowNo Where FlowNoIndex= 12".
            strSQL = "Delete From SysFlowNo Where FlowNoIndex= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' NEEDINSERT would let a later SaveToDB re-insert the current values, but
                ' ClearData below replaces them with defaults first.
                lObjStatus = SysObjStatusConstants.CONST_OBJSTATUS_NEEDINSERT
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_Err
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_Err
        End If
        ' Reached only after a successful delete. It resets the fields and sets the key to 0.
        Call ClearData(False)
        Exit Function
Delete_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ' ************************************************************
    '功能：加载数据
    '传入：Key Field's Value
    '传出：成功与否
    ' ************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo LoadDataFromDB_Err

        Dim rsData As Recordset

        rsData = G_objService.DB_ExecSelectSQL("Select * From SysFlowNo Where FlowNoIndex = " & lKey, False)
        ' 判断是否有此数据
        If rsData.EOF Then rsData.Close() : LoadDataFromDB = False : Exit Function

        ' Set before the columns are read. After this point, the only way to return False is the
        ' handler, for example when a column is missing or CInt overflows on a value outside the
        ' Integer range.
        LoadDataFromDB = True

        ' These column names must match the ones in GetUpdateSQL and GetInsertSQL. SB_MyTrim,
        ' SB_MyVal and DB_MyDate convert each raw field value before it is assigned.
        strConstHead1 = G_objService.SB_MyTrim(rsData.Fields("ConstHead1").Value)
        strConstHead2 = G_objService.SB_MyTrim(rsData.Fields("ConstHead2").Value)
        strConstHead3 = G_objService.SB_MyTrim(rsData.Fields("ConstHead3").Value)
        lFlowNoLength = CInt(G_objService.SB_MyVal(rsData.Fields("FlowNoLength").Value))
        strDescription = G_objService.SB_MyTrim(rsData.Fields("Description").Value)
        lIntervalType = CInt(G_objService.SB_MyVal(rsData.Fields("IntervalType").Value))
        dtSetDate = G_objService.DB_MyDate(rsData.Fields("SetDate").Value)
        lDateFormatType = CInt(G_objService.SB_MyVal(rsData.Fields("DateFormatType").Value))
        dtLatestDate = G_objService.DB_MyDate(rsData.Fields("LatestDate").Value)
        lCurrentCount = CInt(G_objService.SB_MyVal(rsData.Fields("CurrentCount").Value))
        lFlowIndex1 = CInt(G_objService.SB_MyVal(rsData.Fields("FlowIndex1").Value))
        lFlowIndex2 = CInt(G_objService.SB_MyVal(rsData.Fields("FlowIndex2").Value))
        lFlowIndex3 = CInt(G_objService.SB_MyVal(rsData.Fields("FlowIndex3").Value))
        lFlowIndex4 = CInt(G_objService.SB_MyVal(rsData.Fields("FlowIndex4").Value))
        lFlowIndex5 = CInt(G_objService.SB_MyVal(rsData.Fields("FlowIndex5").Value))
        lFlowIndex6 = CInt(G_objService.SB_MyVal(rsData.Fields("FlowIndex6").Value))
        lFlowIndex7 = CInt(G_objService.SB_MyVal(rsData.Fields("FlowIndex7").Value))
        lValidFlag = CInt(G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value))
        lFlowIndex8 = CInt(G_objService.SB_MyVal(rsData.Fields("FlowIndex8").Value))
        lFlowIndex9 = CInt(G_objService.SB_MyVal(rsData.Fields("FlowIndex9").Value))
        lFlowIndex10 = CInt(G_objService.SB_MyVal(rsData.Fields("FlowIndex10").Value))
        lStepCount = CInt(G_objService.SB_MyVal(rsData.Fields("StepCount").Value))
        lBackFlag = CInt(G_objService.SB_MyVal(rsData.Fields("BackFlag").Value))
        rsData.Close()

        Exit Function
LoadDataFromDB_Err:
        ' Closes the recordset only if it was opened. If DB_ExecSelectSQL itself failed, rsData is
        ' still Nothing.
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ' ************************************************************
    '功能：获取当前对象的更新SQL语句
    '传入：
    '传出：SQL String
    ' ************************************************************
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SysFlowNo Set "
        strSQL = strSQL & "ConstHead1='" & G_objService.SB_FormatSQLString(strConstHead1) & "',"
        strSQL = strSQL & "ConstHead2='" & G_objService.SB_FormatSQLString(strConstHead2) & "',"
        strSQL = strSQL & "ConstHead3='" & G_objService.SB_FormatSQLString(strConstHead3) & "',"
        strSQL = strSQL & "FlowNoLength=" & lFlowNoLength & ","
        strSQL = strSQL & "Description='" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strSQL = strSQL & "IntervalType=" & lIntervalType & ","
        ' HH is the 24-hour pattern, so afternoon hours are written above 12 and need no AM/PM
        ' marker.
        strSQL = strSQL & "SetDate='" & Format(dtSetDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DateFormatType=" & lDateFormatType & ","
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CurrentCount=" & lCurrentCount & ","
        strSQL = strSQL & "FlowIndex1=" & lFlowIndex1 & ","
        strSQL = strSQL & "FlowIndex2=" & lFlowIndex2 & ","
        strSQL = strSQL & "FlowIndex3=" & lFlowIndex3 & ","
        strSQL = strSQL & "FlowIndex4=" & lFlowIndex4 & ","
        strSQL = strSQL & "FlowIndex5=" & lFlowIndex5 & ","
        strSQL = strSQL & "FlowIndex6=" & lFlowIndex6 & ","
        strSQL = strSQL & "FlowIndex7=" & lFlowIndex7 & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "FlowIndex8=" & lFlowIndex8 & ","
        strSQL = strSQL & "FlowIndex9=" & lFlowIndex9 & ","
        strSQL = strSQL & "FlowIndex10=" & lFlowIndex10 & ","
        strSQL = strSQL & "StepCount=" & lStepCount & ","
        ' The last column has no trailing comma, so adding a column after BackFlag means moving
        ' the comma.
        strSQL = strSQL & "BackFlag=" & lBackFlag & ""
        strSQL = strSQL & " Where FlowNoIndex=" & lFlowNoIndex
        GetUpdateSQL = strSQL
    End Function

    ' ************************************************************
    '功能：获取当前对象的新增SQL语句
    '传入：
    '传出：SQL String
    ' ************************************************************
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SysFlowNo ("
        ' FlowNoIndex is part of the column list, so the value lFlowNoIndex holds at save time
        ' goes into the statement. That is -1 after CopyFromDB and 0 after ClearData.
        strSQL = strSQL & "FlowNoIndex,"
        strSQL = strSQL & "ConstHead1,"
        strSQL = strSQL & "ConstHead2,"
        strSQL = strSQL & "ConstHead3,"
        strSQL = strSQL & "FlowNoLength,"
        strSQL = strSQL & "Description,"
        strSQL = strSQL & "IntervalType,"
        strSQL = strSQL & "SetDate,"
        strSQL = strSQL & "DateFormatType,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "CurrentCount,"
        strSQL = strSQL & "FlowIndex1,"
        strSQL = strSQL & "FlowIndex2,"
        strSQL = strSQL & "FlowIndex3,"
        strSQL = strSQL & "FlowIndex4,"
        strSQL = strSQL & "FlowIndex5,"
        strSQL = strSQL & "FlowIndex6,"
        strSQL = strSQL & "FlowIndex7,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "FlowIndex8,"
        strSQL = strSQL & "FlowIndex9,"
        strSQL = strSQL & "FlowIndex10,"
        strSQL = strSQL & "StepCount,"
        strSQL = strSQL & "BackFlag"
        strSQL = strSQL & ") Values("
        ' The key is written as a bare number, so the values start with "Values(-1," after
        ' CopyFromDB.
        strSQL = strSQL & lFlowNoIndex & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConstHead1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConstHead2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConstHead3) & "',"
        strSQL = strSQL & lFlowNoLength & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strSQL = strSQL & lIntervalType & ","
        ' Uses the same date pattern as GetUpdateSQL, so both statements store the same text for
        ' the same value.
        strSQL = strSQL & "'" & Format(dtSetDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lDateFormatType & ","
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lCurrentCount & ","
        strSQL = strSQL & lFlowIndex1 & ","
        strSQL = strSQL & lFlowIndex2 & ","
        strSQL = strSQL & lFlowIndex3 & ","
        strSQL = strSQL & lFlowIndex4 & ","
        strSQL = strSQL & lFlowIndex5 & ","
        strSQL = strSQL & lFlowIndex6 & ","
        strSQL = strSQL & lFlowIndex7 & ","
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lFlowIndex8 & ","
        strSQL = strSQL & lFlowIndex9 & ","
        strSQL = strSQL & lFlowIndex10 & ","
        strSQL = strSQL & lStepCount & ","
        strSQL = strSQL & lBackFlag & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    '* 公式名称 : ClearData  ' 清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '对象状态
        lObjStatus = SysObjStatusConstants.CONST_OBJSTATUS_NEEDINSERT

        ' Key 0 is not negative, so LoadFromDB(), CopyFromDB() and Delete() called without an
        ' argument will target key 0 rather than refuse.
        lFlowNoIndex = 0
        strConstHead1 = ""
        strConstHead2 = ""
        strConstHead3 = ""
        lFlowNoLength = 4
        strDescription = ""
        lIntervalType = 1
        ' The same fixed date is used for SetDate and LatestDate, and SaveToDB writes it like any
        ' other date.
        dtSetDate = CDate("1900-01-01")
        lDateFormatType = 0
        dtLatestDate = CDate("1900-01-01")
        lCurrentCount = 0
        lFlowIndex1 = 1
        lFlowIndex2 = 7
        lFlowIndex3 = 4
        lFlowIndex4 = 5
        lFlowIndex5 = -1
        lFlowIndex6 = -1
        lFlowIndex7 = -1
        lFlowIndex8 = -1
        lFlowIndex9 = -1
        lFlowIndex10 = -1
        lValidFlag = 1
        lStepCount = 1
        lBackFlag = 0

    End Sub

    ' ************************************************************
    '功能：设定默认值
    '传入：
    '传出：
    ' ************************************************************
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ' ************************************************************
    '功能：改变对象状态
    '传入：
    '传出：
    ' ************************************************************
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.CONST_OBJSTATUS_NEEDINSERT
                ' 保持状态
            Case SysObjStatusConstants.CONST_OBJSTATUS_NEEDUPDATE
                ' 保持状态
            Case SysObjStatusConstants.CONST_OBJSTATUS_NOCHOG
                ' 改变状态
                lObjStatus = SysObjStatusConstants.CONST_OBJSTATUS_NEEDUPDATE
            Case SysObjStatusConstants.CONST_OBJSTATUS_NEEDDELETE
                ' 保持状态
        End Select

    End Sub
End Class
