' Holds one record of the MTInspection table, keyed by the integer InspectionID, and moves it
' between memory and the database through a status cycle. LoadFromDB fills the fields and sets
' status 1, edits through the data setters turn 1 into 2, and SaveToDB inserts at status 0 or
' updates at status 2. G_objService supplies the connection, the query and update calls and the
' value-conversion helpers, so it must hold a connected service before any database method runs.
' The two integer columns, Inspectionlocation and InspectionType, go into the SQL as bare numbers,
' while text and dates are quoted.
Imports ADODB
Imports CalvoBex.SysXmlFun
Public Class MTInspection
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Status read by SaveToDB: 0 inserts, 2 updates, 1 needs no write, and any other value is
    ''' reported as an error.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Appended to by every failure path and never reset here, so one message can carry text from
    ''' several calls.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    ''' Row key; -1 after ClearData, and the default target of LoadFromDB, CopyFromDB and Delete
    ''' when they get no key.
    ''' </summary>
    Dim lInspectionID As Int32
    Dim strInspectionCode As String
    Dim strWareHouseNo As String
    Dim dtInspectionDate As Date
    Dim strInspectionPersonNo As String
    ''' <summary>
    ''' Integer columns that ClearData sets to 0; the SQL builders write them without quotes.
    ''' </summary>
    Dim lInspectionlocation As Int32
    Dim lInspectionType As Int32
    Dim strInspectionContent As String
    Dim strInspectionResults As String
    Dim strLastPersonNo As String
    Dim dtLastDate As Date
    Dim strMakingPersonNo As String
    ''' <summary>
    ''' The two making fields and the two last-change fields are saved exactly as held; nothing in
    ''' this class fills them in during SaveToDB.
    ''' </summary>
    Dim dtMakingDate As Date
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        ' Replaces G_objService only when the given service reports a connection, returning False
        ' and keeping the old one otherwise.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Overloads Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Direct assignment that bypasses ChangeObjStatus, letting a caller force the next
            ' SaveToDB to insert or update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public Overloads Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    '盘点单号
    Public Overloads Property InspectionID() As Int32
        Get
            InspectionID = lInspectionID
        End Get
        Set(ByVal Value As Int32)
            ' Changing the key does not mark the object edited; it only changes which row the next
            ' update, default load or default delete uses.
            lInspectionID = Value
        End Set
    End Property
    '盘点编号
    Public Overloads Property InspectionCode() As String
        Get
            InspectionCode = strInspectionCode
        End Get
        Set(ByVal Value As String)
            ' Each data setter compares first, so rewriting the same value keeps a loaded object
            ' at status 1 and avoids an unneeded update.
            If strInspectionCode <> Value Then
                strInspectionCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '仓库编号
    Public Overloads Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '盘点日期
    Public Overloads Property InspectionDate() As Date
        Get
            InspectionDate = dtInspectionDate
        End Get
        Set(ByVal Value As Date)
            If dtInspectionDate <> Value Then
                dtInspectionDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '盘点人员
    Public Overloads Property InspectionPersonNo() As String
        Get
            InspectionPersonNo = strInspectionPersonNo
        End Get
        Set(ByVal Value As String)
            If strInspectionPersonNo <> Value Then
                strInspectionPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '盘点位置
    Public Overloads Property Inspectionlocation() As Int32
        Get
            Inspectionlocation = lInspectionlocation
        End Get
        Set(ByVal Value As Int32)
            ' The numeric setters follow the same rule: setting 5 when 5 is held changes nothing,
            ' while setting 6 moves status 1 to 2.
            If lInspectionlocation <> Value Then
                lInspectionlocation = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '盘点类型
    Public Overloads Property InspectionType() As Int32
        Get
            InspectionType = lInspectionType
        End Get
        Set(ByVal Value As Int32)
            If lInspectionType <> Value Then
                lInspectionType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '盘点内容
    Public Overloads Property InspectionContent() As String
        Get
            InspectionContent = strInspectionContent
        End Get
        Set(ByVal Value As String)
            If strInspectionContent <> Value Then
                strInspectionContent = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '盘点结果
    Public Overloads Property InspectionResults() As String
        Get
            InspectionResults = strInspectionResults
        End Get
        Set(ByVal Value As String)
            If strInspectionResults <> Value Then
                strInspectionResults = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '异动管理员
    Public Overloads Property LastPersonNo() As String
        Get
            LastPersonNo = strLastPersonNo
        End Get
        Set(ByVal Value As String)
            If strLastPersonNo <> Value Then
                strLastPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '异动时间
    Public Overloads Property LastDate() As Date
        Get
            LastDate = dtLastDate
        End Get
        Set(ByVal Value As Date)
            If dtLastDate <> Value Then
                dtLastDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '建档人员
    Public Overloads Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '设档日期
    Public Overloads Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loads by lKey, or by the held InspectionID when lKey is omitted; with both negative it
    ''' returns False and leaves fields and message untouched.
    ''' </summary>
    Public Overloads Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim bReadOK As Boolean
        On Error GoTo ErrHand
        If lKey < 0 Then lKey = lInspectionID
        If lKey < 0 Then Exit Function

        bReadOK = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lInspectionID = lKey
                bReadOK = True
            Else
                ' No matching row is handled like an error, so after a failed read the object is
                ' cleared to key -1 and status 0.
                GoTo ErrHand
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If
        ' Status 1 is set only after every field has been read, because LoadDataFromDB assigns the
        ' fields directly instead of through the setters.
        lObjStatus = 1
        LoadFromDB = bReadOK
        Exit Function
ErrHand:
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Makes the object a new, unsaved copy of a stored record. With InspectionID 42 loaded and
    ''' unchanged (status 1), CopyFromDB() skips the read, sets the key to -1 and the status to 0,
    ''' and the next SaveToDB inserts a second row with the same values. If the object was edited
    ''' (status 2), row 42 is reloaded first, so the edits are lost.
    ''' </summary>
    Public Overloads Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lInspectionID
        ' With no usable key it returns False, the default, without setting a message.
        If lKey < 0 Then
            Exit Function
        End If
        If lKey = lInspectionID And lObjStatus = 1 Then
            lInspectionID = -1
            lObjStatus = 0
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) = True Then
                lInspectionID = -1
                lObjStatus = 0
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Status 0 inserts and stores the new key, status 2 updates the row under the current key, and
    ''' status 1 returns True with no database write; both writes leave the status at 1.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo ErrHand

        SaveToDB = False
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case 0                               ''新增
                    strSQL = GetInsertSQL()
                    ' A returned key of 0 or less is taken as a failed insert, and the key field
                    ' keeps that returned value.
                    lInspectionID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInspectionID > 0 Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHand
                    End If
                Case 2                               ''变更
                    strSQL = GetUpdateSQL()
                    ' The update always writes all twelve data columns, not just the ones that
                    ' were edited.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHand
                    Else
                        lObjStatus = 1
                        SaveToDB = True
                    End If
                Case 1
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHand
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If
        Exit Function
ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Removes the row for lKey, or for the held key when lKey is omitted. On success this object
    ''' is cleared even if lKey pointed at a different row, so callers that delete another record by
    ''' key lose the fields held here.
    ''' </summary>
    Public Overloads Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim strSQL As String
        On Error GoTo ErrHand
        If lKey < 0 Then lKey = lInspectionID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() = True Then
            strSQL = "Delete From MTInspection Where InspectionID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = 0
                Call ClearData(False)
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
        Exit Function
ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim rsData As ADODB.Recordset
        On Error GoTo ErrHand
        ' The key is concatenated into the WHERE clause as a number; at most one row is expected.
        rsData = G_objService.DB_ExecSelectSQL("Select * From MTInspection Where InspectionID = " & lKey, False)
        If rsData.EOF = True Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
            ' Fields are assigned directly, so the status is not touched here; LoadFromDB sets it
            ' once the read succeeds.
            lInspectionID = G_objService.SB_MyVal(rsData.Fields("InspectionID").Value)         ''盘点单号
            strInspectionCode = G_objService.SB_MyTrim(rsData.Fields("InspectionCode").Value)       ''盘点编号
            strWareHouseNo = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)       ''仓库编号
            dtInspectionDate = G_objService.DB_MyDate(rsData.Fields("InspectionDate").Value)         ''盘点日期
            strInspectionPersonNo = G_objService.SB_MyTrim(rsData.Fields("InspectionPersonNo").Value)       ''盘点人员
            ' Both integer columns go through SB_MyVal, the same helper used for the key.
            lInspectionlocation = G_objService.SB_MyVal(rsData.Fields("Inspectionlocation").Value)         ''盘点位置
            lInspectionType = G_objService.SB_MyVal(rsData.Fields("InspectionType").Value)         ''盘点类型
            strInspectionContent = G_objService.SB_MyTrim(rsData.Fields("InspectionContent").Value)       ''盘点内容
            strInspectionResults = G_objService.SB_MyTrim(rsData.Fields("InspectionResults").Value)       ''盘点结果
            strLastPersonNo = G_objService.SB_MyTrim(rsData.Fields("LastPersonNo").Value)       ''异动管理员
            dtLastDate = G_objService.DB_MyDate(rsData.Fields("LastDate").Value)         ''异动时间
            strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)       ''建档人员
            dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)         ''设档日期
        End If
        rsData.Close()
        Exit Function
ErrHand:
        ' The message is appended first, then the recordset is closed only if it exists and is
        ' still open.
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds the UPDATE text. With location 3 and type 1 it contains
    ''' Inspectionlocation=3,InspectionType=1, unquoted, while text values are quoted after
    ''' SB_FormatSQLString and dates use the yyyy-MM-dd HH:mm:ss pattern.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MTInspection Set "
        strSQL = strSQL & "InspectionCode='" & G_objService.SB_FormatSQLString(strInspectionCode) & "',"       ''盘点编号
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"       ''仓库编号
        strSQL = strSQL & "InspectionDate='" & Format(dtInspectionDate, "yyyy-MM-dd HH:mm:ss") & "',"         ''盘点日期
        strSQL = strSQL & "InspectionPersonNo='" & G_objService.SB_FormatSQLString(strInspectionPersonNo) & "',"       ''盘点人员
        strSQL = strSQL & "Inspectionlocation=" & lInspectionlocation & ","         ''盘点位置
        strSQL = strSQL & "InspectionType=" & lInspectionType & ","         ''盘点类型
        strSQL = strSQL & "InspectionContent='" & G_objService.SB_FormatSQLString(strInspectionContent) & "',"       ''盘点内容
        strSQL = strSQL & "InspectionResults='" & G_objService.SB_FormatSQLString(strInspectionResults) & "',"       ''盘点结果
        strSQL = strSQL & "LastPersonNo='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"       ''异动管理员
        strSQL = strSQL & "LastDate='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"         ''异动时间
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"       ''建档人员
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"         ''设档日期

        ' Targets the row under the key held now, so the key must not have been reassigned since
        ' the load or insert.
        strSQL = strSQL & " Where InspectionID=" & lInspectionID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' The INSERT leaves out InspectionID, and SaveToDB receives the new key from DB_GetInsertID.
    ''' The twelve names in the column list and the twelve values below must stay in the same order.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into MTInspection ("
        strSQL = strSQL & "InspectionCode,"         ''盘点编号
        strSQL = strSQL & "WareHouseNo,"         ''仓库编号
        strSQL = strSQL & "InspectionDate,"         ''盘点日期
        strSQL = strSQL & "InspectionPersonNo,"         ''盘点人员
        strSQL = strSQL & "Inspectionlocation,"         ''盘点位置
        strSQL = strSQL & "InspectionType,"         ''盘点类型
        strSQL = strSQL & "InspectionContent,"         ''盘点内容
        strSQL = strSQL & "InspectionResults,"         ''盘点结果
        strSQL = strSQL & "LastPersonNo,"         ''异动管理员
        strSQL = strSQL & "LastDate,"         ''异动时间
        strSQL = strSQL & "MakingPersonNo,"         ''建档人员
        strSQL = strSQL & "MakingDate"         ''设档日期
        strSQL = strSQL & ") Values("

        '盘点编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInspectionCode) & "',"
        '仓库编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        '盘点日期
        strSQL = strSQL & "'" & Format(dtInspectionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '盘点人员
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInspectionPersonNo) & "',"
        '盘点位置
        strSQL = strSQL & "" & lInspectionlocation & ","
        '盘点类型
        strSQL = strSQL & "" & lInspectionType & ","
        '盘点内容
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInspectionContent) & "',"
        '盘点结果
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInspectionResults) & "',"
        '异动管理员
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        '异动时间
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '建档人员
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '设档日期
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' Closing the value list completes the statement handed to DB_GetInsertID.
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Puts every field back to its empty default, with key -1 and status 0, so the next SaveToDB
    ''' inserts; the date fields are set from a string literal converted to Date.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = 0
        lInspectionID = -1         ''盘点单号
        strInspectionCode = ""         ''盘点编号
        strWareHouseNo = ""         ''仓库编号
        dtInspectionDate = "1900-01-01"         ''盘点日期
        strInspectionPersonNo = ""         ''盘点人员
        lInspectionlocation = 0         ''盘点位置
        lInspectionType = 0         ''盘点类型
        strInspectionContent = ""         ''盘点内容
        strInspectionResults = ""         ''盘点结果
        strLastPersonNo = ""         ''异动管理员
        dtLastDate = "1900-01-01"         ''异动时间
        strMakingPersonNo = ""         ''建档人员
        dtMakingDate = "1900-01-01"         ''设档日期
    End Sub
    Private Sub SetDefaultNew()
        ' A newly constructed object starts in this cleared state.
        Call ClearData(False)
    End Sub
    ''' <summary>
    ''' Promotes only status 1 to 2. A new object stays at 0 so it is still inserted, an edited one
    ''' stays at 2, and 3 or any other value is left unchanged and later rejected by SaveToDB.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case 0 ''新增
            Case 2 ''变更
            Case 1 ''正常
                lObjStatus = 2 ''变更
            Case 3
            Case Else

        End Select
    End Sub
End Class
