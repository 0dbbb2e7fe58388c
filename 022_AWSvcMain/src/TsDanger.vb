''' <summary>
''' Holds one TsDanger table row, keyed by UNNo, as a set of string fields and keeps it in step with
''' the database through the service in G_objService. A status field drives persistence. LoadFromDB
''' marks the object synchronized, and each property setter that receives a different value moves a
''' synchronized object to out of date. SaveToDB then inserts for a new object, updates an
''' out-of-date one, or does nothing when synchronized. SetService must supply a connected service
''' before any database call. Failures return False and append text to ErrorMessage instead of
''' raising.
''' </summary>
Public Class TsDanger
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Persistence state read by SaveToDB. ClearData, Delete and CopyFromDB set it to NEW_OBJ, a
    ''' load or save sets it to SYNCHRO_OK, and ChangeObjStatus sets it to OUT_OF_DATE_OBJ.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text for failures. Every error path appends to it and nothing shown clears it, so
    ''' earlier messages stay in front of newer ones.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the row. LoadFromDB, CopyFromDB and Delete fall back to it when called without a key,
    ''' and GetUpdateSQL uses it in the Where clause.
    ''' </summary>
    Private strUNNo As String
    Private strClass As String
    Private strDangerNameC As String
    Private strSubstance As String
    Private strEms As String
    Private strSeperate As String
    Private strDescription As String
    Private strPackage As String
    Private strSubDanger As String
    Private strTransName As String
    Private strIMDGCode As String
    Private strFlashPoint As String


    Public Sub New()
        ' The object starts empty and in NEW_OBJ state, so a SaveToDB without a prior load would
        ' insert.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The given service is kept only when it reports a connection. A disconnected one is rejected
    ''' and any previously set service stays in place. objSvc must not be Nothing, since its
    ''' DB_IsConnect is read first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '*****************************************************************************************
    '*名称：ObjStatus
    '*描述：对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns the state directly without ChangeObjStatus, so a caller can force SaveToDB
            ' into insert, update or no action.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '*****************************************************************************************
    '*名称：ErrorMessage
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '*****************************************************************************************
    '*名称：UNNo
    '*描述：属性
    Public Property UNNo() As String
        Get
            Return strUNNo
        End Get
        Set(ByVal Value As String)
            ' Only a real change calls ChangeObjStatus, so assigning the same UNNo leaves a
            ' synchronized object synchronized. Changing the key of a loaded object makes SaveToDB
            ' update the row whose UNNo is the new value, since GetUpdateSQL filters on strUNNo.
            If strUNNo <> Value Then
                strUNNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：ClassCode
    '*描述：属性
    Public Property ClassCode() As String
        Get
            Return strClass
        End Get
        Set(ByVal Value As String)
            ' Same pattern as UNNo. For example, after loading, setting ClassCode to a different
            ' value moves SYNCHRO_OK to OUT_OF_DATE_OBJ, while setting the loaded value again
            ' changes nothing.
            If strClass <> Value Then
                strClass = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：DangerNameC
    '*描述：属性
    Public Property DangerNameC() As String
        Get
            Return strDangerNameC
        End Get
        Set(ByVal Value As String)
            If strDangerNameC <> Value Then
                strDangerNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：Substance
    '*描述：属性
    Public Property Substance() As String
        Get
            Return strSubstance
        End Get
        Set(ByVal Value As String)
            If strSubstance <> Value Then
                strSubstance = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：Ems
    '*描述：属性
    Public Property Ems() As String
        Get
            Return strEms
        End Get
        Set(ByVal Value As String)
            If strEms <> Value Then
                strEms = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：Seperate
    '*描述：属性
    Public Property Seperate() As String
        Get
            Return strSeperate
        End Get
        Set(ByVal Value As String)
            If strSeperate <> Value Then
                strSeperate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：Description
    '*描述：属性
    Public Property Description() As String
        Get
            Return strDescription
        End Get
        Set(ByVal Value As String)
            If strDescription <> Value Then
                strDescription = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：Package
    '*描述：属性
    Public Property Package() As String
        Get
            Return strPackage
        End Get
        Set(ByVal Value As String)
            If strPackage <> Value Then
                strPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：SubDanger
    '*描述：属性
    Public Property SubDanger() As String
        Get
            Return strSubDanger
        End Get
        Set(ByVal Value As String)
            If strSubDanger <> Value Then
                strSubDanger = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：TransName
    '*描述：属性
    Public Property TransName() As String
        Get
            Return strTransName
        End Get
        Set(ByVal Value As String)
            If strTransName <> Value Then
                strTransName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：IMDGCode
    '*描述：属性
    Public Property IMDGCode() As String
        Get
            Return strIMDGCode
        End Get
        Set(ByVal Value As String)
            If strIMDGCode <> Value Then
                strIMDGCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '*****************************************************************************************
    '*名称：FlashPoint
    '*描述：属性
    Public Property FlashPoint() As String
        Get
            Return strFlashPoint
        End Get
        Set(ByVal Value As String)
            If strFlashPoint <> Value Then
                strFlashPoint = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '*****************************************************************************************
    '*名称：LoadFromDB
    '*功能：根据关键字，从数据库中读取数据
    '*参数：strKey:要读取的关键字,缺省为现有的编号
    '*返回：True:成功，False:失败
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean


        '要读取的关键字为空,则读取当前数据
        On Error GoTo ErrHand

        ' An empty argument falls back to the current UNNo. When both are empty the method returns
        ' False at once, without clearing data or writing an error message.
        If strKey = "" Then strKey = strUNNo
        If strKey = "" Then Return False

        LoadFromDB = False

        ' A missing connection jumps to ErrHand, which also clears the current data.
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        ' The key is stored only after the row is read, so UNNo matches the loaded fields. A
        ' missing row goes to ErrHand with no message of its own added.
        If LoadDataFromDB(strKey) Then
            strUNNo = strKey

            LoadFromDB = True
        Else
            GoTo ErrHand
        End If

        ' Fields now match the row, so setters track changes from here.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK   '完全同步

        Return LoadFromDB
' Every failure after the key check ends here. ClearData empties all fields including UNNo and
' resets the state to NEW_OBJ, then the runtime error text, if any, is appended.
ErrHand:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '*****************************************************************************************
    '*名称：CopyFromDB
    '*功能：根据关键字，从数据库中读取数据到另一个对象
    '*参数：strKey:要读取的关键字
    '*返回：True:成功，False:失败
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Same key fallback as LoadFromDB.
        If strKey = "" Then strKey = strUNNo
        If strKey = "" Then Return False
        ' When the requested key is already loaded and unchanged, no read is needed. Only the
        ' state flips to NEW_OBJ, so the next SaveToDB issues an insert with the current fields,
        ' UNNo included.
        If strKey = strUNNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ
            Return True
        End If

        ' Otherwise the row is loaded, which clears everything on failure, and is then marked new
        ' the same way.
        If LoadFromDB(strKey) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ
            Return True
        Else
            Return False
        End If

    End Function
    '*****************************************************************************************
    '*名称：SaveToDB
    '*功能：把数据存储到数据库
    '*参数：
    '*返回：True:成功，False:失败
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo ErrHand
        ' Checked first, so no SQL is built without a connection.
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        ' The state decides the statement. NEW_OBJ inserts, OUT_OF_DATE_OBJ updates by UNNo,
        ' SYNCHRO_OK succeeds with no database call, and any other state, such as NOT_LOADED_OBJ,
        ' is an error. Unlike in LoadFromDB, failures here keep the field values.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ                  '新建立的对象
                strSQL = GetInsertSQL()
                ' Only a successful execution marks the object synchronized. On failure it stays
                ' NEW_OBJ, so a retry inserts again.
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK    '完全同步
                    Return True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo ErrHand
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.OUT_OF_DATE_OBJ                        '旧的对象
                strSQL = GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK    '完全同步
                    Return True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo ErrHand
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK        '完全同步
                Return True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo ErrHand
        End Select

ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    '*****************************************************************************************
    '*名称：Delete
    '*功能：把数据从数据库中删除
    '*参数：strKey:要删除的关键字
    '*返回：True:成功，False:失败
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String

        On Error GoTo ErrHand

        ' Same key fallback as LoadFromDB, but an empty result sets an error message before
        ' returning False.
        If strKey = "" Then strKey = strUNNo

        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key goes through SB_FormatSQLString before being quoted into the statement, as
            ' in every statement this class builds.
            strSQL = "Delete TsDanger Where UNNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a successful delete, ClearData at the end leaves an empty NEW_OBJ object.
                ' A failed delete goes to ErrHand and keeps the fields.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHand
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        ClearData()

        Exit Function

ErrHand:

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '*****************************************************************************************
    '*名称：LoadDataFromDB
    '*功能：根据关键字，从数据库中读取数据
    '*参数：strKey:要读取的关键字，不能为空
    '*返回：True:成功，False:失败
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        Dim rsTemp As ADODB.Recordset

        On Error GoTo ErrHand

        ' Reads every column of the row with this UNNo. Only the current record of the result is
        ' used.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From TsDanger Where UNNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' When no row matches, the recordset is closed and False is returned with no error
        ' message, which LoadFromDB treats as a failure.
        If rsTemp.EOF Then
            rsTemp.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        ' Set before the field reads. An error in any read jumps to ErrHand, which returns False
        ' instead.
        LoadDataFromDB = True

        ' UNNo is not read here; LoadFromDB assigns it from the key after this returns True. Each
        ' value passes through SB_MyTrim before being stored.
        strClass = G_objService.SB_MyTrim(rsTemp.Fields("Class").Value)
        strDangerNameC = G_objService.SB_MyTrim(rsTemp.Fields("DangerNameC").Value)
        strSubstance = G_objService.SB_MyTrim(rsTemp.Fields("Substance").Value)
        strEms = G_objService.SB_MyTrim(rsTemp.Fields("Ems").Value)
        strSeperate = G_objService.SB_MyTrim(rsTemp.Fields("Seperate").Value)
        strDescription = G_objService.SB_MyTrim(rsTemp.Fields("Description").Value)
        strPackage = G_objService.SB_MyTrim(rsTemp.Fields("Package").Value)
        strSubDanger = G_objService.SB_MyTrim(rsTemp.Fields("SubDanger").Value)
        strTransName = G_objService.SB_MyTrim(rsTemp.Fields("TransName").Value)
        strIMDGCode = G_objService.SB_MyTrim(rsTemp.Fields("IMDGCode").Value)
        strFlashPoint = G_objService.SB_MyTrim(rsTemp.Fields("FlashPoint").Value)
        rsTemp.Close()

        Exit Function
ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it exists and is still open, so a failure in the select
        ' itself does not cause a second error here.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
        Return False

    End Function

    '*****************************************************************************************
    '*名称：GetUpdateSQL
    '*功能：获取更新数据的SQL语句
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        ' Writes every column except UNNo, which selects the row. Each value is passed through
        ' SB_FormatSQLString and quoted.
        strSQL = "Update TsDanger Set "
        strSQL = strSQL & "Class='" & G_objService.SB_FormatSQLString(strClass) & "',"
        strSQL = strSQL & "DangerNameC='" & G_objService.SB_FormatSQLString(strDangerNameC) & "',"
        strSQL = strSQL & "Substance='" & G_objService.SB_FormatSQLString(strSubstance) & "',"
        strSQL = strSQL & "Ems='" & G_objService.SB_FormatSQLString(strEms) & "',"
        strSQL = strSQL & "Seperate='" & G_objService.SB_FormatSQLString(strSeperate) & "',"
        strSQL = strSQL & "Description='" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strSQL = strSQL & "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "SubDanger='" & G_objService.SB_FormatSQLString(strSubDanger) & "',"
        strSQL = strSQL & "TransName='" & G_objService.SB_FormatSQLString(strTransName) & "',"
        strSQL = strSQL & "IMDGCode='" & G_objService.SB_FormatSQLString(strIMDGCode) & "',"
        strSQL = strSQL & "FlashPoint='" & G_objService.SB_FormatSQLString(strFlashPoint) & "'"
        strSQL = strSQL & " Where UNNo='" & G_objService.SB_FormatSQLString(strUNNo) & "'"

        Return strSQL
    End Function

    '*****************************************************************************************
    '*名称：GetInsertSQL
    '*功能：获取插入数据的SQL语句
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list must stay in the same order. Adding a field means
        ' adding it to both lists, to GetUpdateSQL, to LoadDataFromDB and to ClearData.
        strSQL = "Insert Into TsDanger ("

        strSQL = strSQL & "UNNo,"
        strSQL = strSQL & "Class,"
        strSQL = strSQL & "DangerNameC,"
        strSQL = strSQL & "Substance,"
        strSQL = strSQL & "Ems,"
        strSQL = strSQL & "Seperate,"
        strSQL = strSQL & "Description,"
        strSQL = strSQL & "Package,"
        strSQL = strSQL & "SubDanger,"
        strSQL = strSQL & "TransName,"
        strSQL = strSQL & "IMDGCode,"
        strSQL = strSQL & "FlashPoint"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClass) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDangerNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubstance) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEms) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSeperate) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubDanger) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIMDGCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFlashPoint) & "'"
        strSQL = strSQL & ")"

        Return strSQL

    End Function

    '*****************************************************************************************
    '*名称：ClearData
    '*功能：清除数据
    Public Sub ClearData()
        ' Resets the state as well as the values. After clearing, edits never mark the object out
        ' of date, and SaveToDB would insert.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ        '新的对象

        strUNNo = ""
        strClass = ""
        strDangerNameC = ""
        strSubstance = ""
        strEms = ""
        strSeperate = ""
        strDescription = ""
        strPackage = ""
        strSubDanger = ""
        strTransName = ""
        strIMDGCode = ""
        strFlashPoint = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()

    End Sub

    ' 状态变化处理
    Private Sub ChangeObjStatus()
        ' Only SYNCHRO_OK changes: the first edit after a load or save moves it to
        ' OUT_OF_DATE_OBJ. New and out-of-date objects already have the right save action.
        ' NOT_LOADED_OBJ stays as it is, and SaveToDB rejects it.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ                  '新建立的对象
                '不需处理
            Case CalvoBex.SysConst.SysObjStatusConstants.OUT_OF_DATE_OBJ                        '旧的对象
                '不需处理
            Case CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK        '完全同步
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OUT_OF_DATE_OBJ
            Case CalvoBex.SysConst.SysObjStatusConstants.NOT_LOADED_OBJ
                '不需处理
        End Select
    End Sub

End Class
