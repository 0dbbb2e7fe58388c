' Keeps one row of the SysDBField table in memory and syncs it with the database through
' G_objService. Each column has a property, and each setter that receives a different value calls
' ChangeObjStatus, which turns a Retrieved object into Changed. That status decides what SaveToDB
' does: it inserts a New object and takes the key the database returns, updates a Changed one, or
' does nothing for a Retrieved one. LoadFromDB reads a row by DBFieldIndex through LoadDataFromDB
' and marks it Retrieved, CopyFromDB turns loaded data into a New unsaved copy, and Delete removes
' a row by key and clears the fields. Every database method first checks G_objService.DB_IsConnect
' and reports failure through its Boolean result plus text added to ErrorMessage.
Option Strict Off
Option Explicit On 
Imports ADODB
Imports CalvoBex
Public Class SysDBField
    Inherits CalvoBex.SysBaseCargo
    '對象狀態
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    '錯誤信息
    Dim strErrorMsg As String

    '建立新資料時各欄位的預設值
    Public Sub New()
        '資料欄位起始值
        SetDefaultNew()
    End Sub

    '內部參數
    Dim lDBFieldIndex As Integer
    ''' <summary>
    ''' Column values of the current row, apart from the key above. Their names match the columns
    ''' read in LoadDataFromDB and written by GetInsertSQL and GetUpdateSQL, so a new column needs a
    ''' field, a property, a line in both SQL builders, a read in LoadDataFromDB and a reset in
    ''' ClearData.
    ''' </summary>
    Dim lFieldType As Integer
    Dim strTableName As String
    Dim strFieldName As String
    Dim strRenameTable As String
    Dim lDataType As Integer
    Dim lMstTypeIndex As Integer
    Dim lSubTypeIndex As Integer
    Dim strLanguage0 As String
    Dim strLanguage1 As String
    Dim strLanguage2 As String
    Dim strLanguage3 As String
    Dim strLanguage4 As String
    Dim strLanguage5 As String
    Dim lMultiLineFlag As Integer
    Dim lFieldSize As Integer
    Dim strFormatText As String
    Dim strAttSQL As String


    '資料服務對象
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The server is stored only when it reports a live connection. On False the previously
        ' stored G_objService stays in place and keeps being used by the load, save and delete
        ' methods.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '對象狀態
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Unlike the column setters, this writes the status directly without ChangeObjStatus,
            ' so a caller can force New to make SaveToDB insert, or Retrieved to make it skip
            ' writing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '錯誤信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '資料庫主鍵
    Public Property DBFieldIndex() As Integer
        Get
            DBFieldIndex = lDBFieldIndex
        End Get
        Set(ByVal Value As Integer)
            ' Setting the key does not call ChangeObjStatus, so changing only the key on a
            ' Retrieved object gives SaveToDB nothing to write. The key is still the default for
            ' LoadFromDB, CopyFromDB and Delete, and it is the Where target of GetUpdateSQL.
            lDBFieldIndex = Value
        End Set
    End Property

    'FieldType
    Public Property FieldType() As Integer
        Get
            FieldType = lFieldType
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change marks the object. For a Retrieved object with FieldType 3,
            ' assigning 3 keeps it Retrieved, while assigning 4 makes it Changed so the next
            ' SaveToDB issues an UPDATE.
            If lFieldType <> Value Then
                lFieldType = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'TableName
    Public Property TableName() As String
        Get
            TableName = strTableName
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' does not mark the object changed. The other string setters behave the same way.
            If strTableName <> Value Then
                strTableName = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'FieldName
    Public Property FieldName() As String
        Get
            FieldName = strFieldName
        End Get
        Set(ByVal Value As String)
            If strFieldName <> Value Then
                strFieldName = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'RenameTable
    Public Property RenameTable() As String
        Get
            RenameTable = strRenameTable
        End Get
        Set(ByVal Value As String)
            If strRenameTable <> Value Then
                strRenameTable = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'DataType
    Public Property DataType() As Integer
        Get
            DataType = lDataType
        End Get
        Set(ByVal Value As Integer)
            If lDataType <> Value Then
                lDataType = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'MstTypeIndex
    Public Property MstTypeIndex() As Integer
        Get
            MstTypeIndex = lMstTypeIndex
        End Get
        Set(ByVal Value As Integer)
            If lMstTypeIndex <> Value Then
                lMstTypeIndex = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'SubTypeIndex
    Public Property SubTypeIndex() As Integer
        Get
            SubTypeIndex = lSubTypeIndex
        End Get
        Set(ByVal Value As Integer)
            If lSubTypeIndex <> Value Then
                lSubTypeIndex = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'Language0
    Public Property Language0() As String
        Get
            Language0 = strLanguage0
        End Get
        Set(ByVal Value As String)
            If strLanguage0 <> Value Then
                strLanguage0 = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'Language1
    Public Property Language1() As String
        Get
            Language1 = strLanguage1
        End Get
        Set(ByVal Value As String)
            If strLanguage1 <> Value Then
                strLanguage1 = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'Language2
    Public Property Language2() As String
        Get
            Language2 = strLanguage2
        End Get
        Set(ByVal Value As String)
            If strLanguage2 <> Value Then
                strLanguage2 = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'Language3
    Public Property Language3() As String
        Get
            Language3 = strLanguage3
        End Get
        Set(ByVal Value As String)
            If strLanguage3 <> Value Then
                strLanguage3 = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'Language4
    Public Property Language4() As String
        Get
            Language4 = strLanguage4
        End Get
        Set(ByVal Value As String)
            If strLanguage4 <> Value Then
                strLanguage4 = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'Language5
    Public Property Language5() As String
        Get
            Language5 = strLanguage5
        End Get
        Set(ByVal Value As String)
            If strLanguage5 <> Value Then
                strLanguage5 = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'MultiLineFlag
    Public Property MultiLineFlag() As Integer
        Get
            MultiLineFlag = lMultiLineFlag
        End Get
        Set(ByVal Value As Integer)
            If lMultiLineFlag <> Value Then
                lMultiLineFlag = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'FieldSize
    Public Property FieldSize() As Integer
        Get
            FieldSize = lFieldSize
        End Get
        Set(ByVal Value As Integer)
            If lFieldSize <> Value Then
                lFieldSize = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'FormatText
    Public Property FormatText() As String
        Get
            FormatText = strFormatText
        End Get
        Set(ByVal Value As String)
            If strFormatText <> Value Then
                strFormatText = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'AttSQL
    Public Property AttSQL() As String
        Get
            AttSQL = strAttSQL
        End Get
        Set(ByVal Value As String)
            If strAttSQL <> Value Then
                strAttSQL = Value
                '更改數據屬于無效狀態
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    '從數據庫讀入數據
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '執行代碼,并返回讀取的狀況
        On Error GoTo L1
        ' A negative key, including the default -1, means "use the current key". If that is also
        ' negative, the function returns its default False without touching the fields or the
        ' message. A cleared object has key 0, not -1, so it passes this check and queries
        ' DBFieldIndex = 0.
        If (lKey < 0) Then
            lKey = lDBFieldIndex
        End If
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        ' If the row is missing or the read fails, control jumps to L1. That path wipes every
        ' field, returns the status to New and the key to 0, so a failed load never leaves
        ' half-loaded data behind.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) = False Then GoTo L1     '讀入數據庫數據
            '設置數據
            lDBFieldIndex = lKey
            ' The key is stored again after the read, and the status is set to Retrieved only on
            ' this success path, so a later SaveToDB writes nothing until a setter changes a
            ' value.
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '設置對象狀態
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SBOSC_Retrieved
        Exit Function
L1:
        Call ClearData()
        ' Adds the current runtime error text to any message set before the jump. strErrorMsg is
        ' not cleared when a call succeeds, so ErrorMessage can still show text from an earlier
        ' failure.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Produces an unsaved copy of a stored row. For example, with key 12 already Retrieved,
    ''' CopyFromDB(12) skips the database, sets the key to -1 and the status to New, and returns
    ''' True, so the next SaveToDB inserts a second row with the same values. After that,
    ''' CopyFromDB() with no argument finds key -1 and returns False.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '根據關鍵字獲取對象
        If (lKey < 0) Then
            lKey = lDBFieldIndex
        End If

        ' If the object already holds this key in the Retrieved state, the second branch reuses
        ' the loaded values instead of reading them again. Any other key goes through LoadFromDB,
        ' which clears the fields if the read fails.
        If lKey < 0 Then
            '無關鍵字,無需讀取數據
            CopyFromDB = False
        ElseIf lKey = lDBFieldIndex And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SBOSC_Retrieved Then
            '已讀取該數據
            lDBFieldIndex = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SBOSC_New
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) = True Then
            '獲取指定關鍵字的數據
            lDBFieldIndex = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SBOSC_New
            CopyFromDB = True
        Else
            '獲取數據失敗
            CopyFromDB = False
        End If
    End Function

    '把數據存入數據庫
    Public Function SaveToDB() As Boolean
        '執行保存代碼,并返回保存成功情況
        On Error GoTo L2
        '檢查數據庫聯結
        If G_objService.DB_IsConnect Then
            Dim strMySQL As String
            '新增或更新
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SBOSC_New
                    '新增數據
                    strMySQL = GetInsertSQL()   '獲取新增數據的SQL
                    ' The value returned for the INSERT becomes the new key. Only a value above 0
                    ' counts as success. On 0 or below the object stays New, but lDBFieldIndex has
                    ' already been overwritten with that value.
                    lDBFieldIndex = G_objService.DB_GetInsertID(strMySQL, False)
                    If lDBFieldIndex > 0 Then
                        '設置對象狀態
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SBOSC_Retrieved
                        SaveToDB = True
                    Else
                        '新增數據錯誤
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SBOSC_Changed        '修改數據
                    strMySQL = GetUpdateSQL()  '獲取更新數據的SQL
                    ' The UPDATE targets the row whose DBFieldIndex equals the current key. On
                    ' success the object is Retrieved again, so calling SaveToDB twice writes only
                    ' once.
                    If G_objService.DB_ExecUpdateSQL(strMySQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SBOSC_Retrieved
                        SaveToDB = True
                    Else
                        '更新數據錯誤
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' An unchanged object returns True without touching the database. Any other
                ' status, such as Deleted, falls through to the failure case.
                Case CalvoBex.SysConst.SysObjStatusConstants.SBOSC_Retrieved
                    '對象狀態無需保存
                    SaveToDB = True
                Case Else
                    '對象狀態不支援保存
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function
L2:
        ' Every failure path in SaveToDB ends here and keeps the fields and the status as they
        ' were, so the caller can correct the values and call again.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    '刪除資料庫數據
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '執行刪除代碼,并返回刪除成功情況
        On Error GoTo L1
        If (lKey < 0) Then
            lKey = lDBFieldIndex
        End If
        ' Without a usable key the call fails with a message before any database access. After
        ' ClearData the key is 0, so Delete() on a cleared object still runs a DELETE for key 0.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            Dim strMysql As String
            ' The key passed in is used directly. Even when it names a different row from the one
            ' held here, a successful delete still runs ClearData on this object, which resets its
            ' status to New and its key to 0.
            strMysql = "Delete From " & "SysDBField" & " Where DBFieldIndex= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strMysql, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SBOSC_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '從資料庫讀入數據
        On Error GoTo L0
        Dim rcsP As Recordset
        Dim strMysql As String

        ' The integer key is turned into text with CStr and built into the query, so exactly one
        ' row or none is expected for a key.
        strMysql = "Select * From SysDBField Where DBFieldIndex = " & CStr(lKey)
        rcsP = G_objService.DB_ExecSelectSQL(strMysql, False)
        ' No row for the key returns False with the fields and the message unchanged. LoadFromDB
        ' then clears the object on its failure path.
        If rcsP.EOF = True Then
            LoadDataFromDB = False
            rcsP.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        ' Integer columns go through G_objService.SB_MyVal and text columns through SB_MyTrim,
        ' each read by column name. A renamed column raises an error here, and that error lands in
        ' L0.
        lDBFieldIndex = G_objService.SB_MyVal(rcsP.Fields("DBFieldIndex").Value)
        lFieldType = G_objService.SB_MyVal(rcsP.Fields("FieldType").Value)
        strTableName = G_objService.SB_MyTrim(rcsP.Fields("TableName").Value)
        strFieldName = G_objService.SB_MyTrim(rcsP.Fields("FieldName").Value)
        strRenameTable = G_objService.SB_MyTrim(rcsP.Fields("RenameTable").Value)
        lDataType = G_objService.SB_MyVal(rcsP.Fields("DataType").Value)
        lMstTypeIndex = G_objService.SB_MyVal(rcsP.Fields("MstTypeIndex").Value)
        lSubTypeIndex = G_objService.SB_MyVal(rcsP.Fields("SubTypeIndex").Value)
        strLanguage0 = G_objService.SB_MyTrim(rcsP.Fields("Language0").Value)
        strLanguage1 = G_objService.SB_MyTrim(rcsP.Fields("Language1").Value)
        strLanguage2 = G_objService.SB_MyTrim(rcsP.Fields("Language2").Value)
        strLanguage3 = G_objService.SB_MyTrim(rcsP.Fields("Language3").Value)
        strLanguage4 = G_objService.SB_MyTrim(rcsP.Fields("Language4").Value)
        strLanguage5 = G_objService.SB_MyTrim(rcsP.Fields("Language5").Value)
        lMultiLineFlag = G_objService.SB_MyVal(rcsP.Fields("MultiLineFlag").Value)
        lFieldSize = G_objService.SB_MyVal(rcsP.Fields("FieldSize").Value)
        strFormatText = G_objService.SB_MyTrim(rcsP.Fields("FormatText").Value)
        strAttSQL = G_objService.SB_MyTrim(rcsP.Fields("AttSQL").Value)
        rcsP.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed on the error path only if it was created and is still open,
        ' since the error may come before DB_ExecSelectSQL returns one.
        If Not rcsP Is Nothing AndAlso rcsP.State = ObjectStateEnum.adStateOpen Then rcsP.Close()
        Exit Function
    End Function

    Private Function GetUpdateSQL() As String
        '獲取修改記錄的SQL
        Dim strMySQL As String
        ' Sets every column except DBFieldIndex. String values go through
        ' G_objService.SB_FormatSQLString and are wrapped in single quotes. Integers are joined
        ' with &, which writes them as decimal text, so FieldType 3 and FieldSize 20 become
        ' "FieldType=3," and "FieldSize=20,".
        strMySQL = "Update " & "SysDBField" & " Set "
        strMySQL = strMySQL & "FieldType=" & lFieldType & ","
        strMySQL = strMySQL & "TableName='" & G_objService.SB_FormatSQLString(strTableName) & "',"
        strMySQL = strMySQL & "FieldName='" & G_objService.SB_FormatSQLString(strFieldName) & "',"
        strMySQL = strMySQL & "RenameTable='" & G_objService.SB_FormatSQLString(strRenameTable) & "',"
        strMySQL = strMySQL & "DataType=" & lDataType & ","
        strMySQL = strMySQL & "MstTypeIndex=" & lMstTypeIndex & ","
        strMySQL = strMySQL & "SubTypeIndex=" & lSubTypeIndex & ","
        strMySQL = strMySQL & "Language0='" & G_objService.SB_FormatSQLString(strLanguage0) & "',"
        strMySQL = strMySQL & "Language1='" & G_objService.SB_FormatSQLString(strLanguage1) & "',"
        strMySQL = strMySQL & "Language2='" & G_objService.SB_FormatSQLString(strLanguage2) & "',"
        strMySQL = strMySQL & "Language3='" & G_objService.SB_FormatSQLString(strLanguage3) & "',"
        strMySQL = strMySQL & "Language4='" & G_objService.SB_FormatSQLString(strLanguage4) & "',"
        strMySQL = strMySQL & "Language5='" & G_objService.SB_FormatSQLString(strLanguage5) & "',"
        strMySQL = strMySQL & "MultiLineFlag=" & lMultiLineFlag & ","
        strMySQL = strMySQL & "FieldSize=" & lFieldSize & ","
        strMySQL = strMySQL & "FormatText='" & G_objService.SB_FormatSQLString(strFormatText) & "',"
        strMySQL = strMySQL & "AttSQL='" & G_objService.SB_FormatSQLString(strAttSQL) & "'"

        ' The row is picked only by the current key, so SaveToDB relies on lDBFieldIndex still
        ' holding the key the row was loaded or inserted with.
        strMySQL = strMySQL & " Where DBFieldIndex=" & lDBFieldIndex
        GetUpdateSQL = strMySQL
    End Function

    Private Function GetInsertSQL() As String
        '獲取新增數據的SQL
        Dim strMySQL As String
        strMySQL = "Insert Into " & "SysDBField" & " ("
        strMySQL = strMySQL & "FieldType,"
        strMySQL = strMySQL & "TableName,"
        strMySQL = strMySQL & "FieldName,"
        strMySQL = strMySQL & "RenameTable,"
        strMySQL = strMySQL & "DataType,"
        strMySQL = strMySQL & "MstTypeIndex,"
        strMySQL = strMySQL & "SubTypeIndex,"
        strMySQL = strMySQL & "Language0,"
        strMySQL = strMySQL & "Language1,"
        strMySQL = strMySQL & "Language2,"
        strMySQL = strMySQL & "Language3,"
        strMySQL = strMySQL & "Language4,"
        strMySQL = strMySQL & "Language5,"
        strMySQL = strMySQL & "MultiLineFlag,"
        strMySQL = strMySQL & "FieldSize,"
        strMySQL = strMySQL & "FormatText,"
        strMySQL = strMySQL & "AttSQL"
        strMySQL = strMySQL & ") Values("
        ' Values follow the column list one for one: integers unquoted, strings quoted after
        ' SB_FormatSQLString. The last value has no trailing comma before the closing parenthesis.
        strMySQL = strMySQL & lFieldType & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strTableName) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strFieldName) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strRenameTable) & "',"
        strMySQL = strMySQL & lDataType & ","
        strMySQL = strMySQL & lMstTypeIndex & ","
        strMySQL = strMySQL & lSubTypeIndex & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLanguage0) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLanguage1) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLanguage2) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLanguage3) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLanguage4) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLanguage5) & "',"
        strMySQL = strMySQL & lMultiLineFlag & ","
        strMySQL = strMySQL & lFieldSize & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strFormatText) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strAttSQL) & "'"
        strMySQL = strMySQL & ")"
        GetInsertSQL = strMySQL
    End Function

    ''' <summary>
    ''' Resets every column, sets the key to 0 and the status to New. The constructor, a failed
    ''' LoadFromDB and a successful Delete all leave the object in this state, ready for SaveToDB to
    ''' insert it.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '恢復欄位為預設的值    
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SBOSC_New
        lDBFieldIndex = 0
        lFieldType = 0
        strTableName = ""
        strFieldName = ""
        strRenameTable = ""
        lDataType = 0
        lMstTypeIndex = 0
        lSubTypeIndex = 0
        strLanguage0 = ""
        strLanguage1 = ""
        strLanguage2 = ""
        strLanguage3 = ""
        strLanguage4 = ""
        strLanguage5 = ""
        lMultiLineFlag = 0
        lFieldSize = 0
        strFormatText = ""
        strAttSQL = ""
    End Sub
    ''' <summary>
    ''' Called from the constructor, so a new object starts in the same state as a cleared one.
    ''' </summary>
    Private Sub SetDefaultNew()
        '建立新資料時各欄位的預設值
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Keeps the save decision consistent. New stays New so the row is still inserted, Changed
    ''' stays Changed, and Retrieved becomes Changed so SaveToDB issues an UPDATE. Deleted is left
    ''' alone, so SaveToDB goes on rejecting it. Any other value is also left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SBOSC_New, _
            CalvoBex.SysConst.SysObjStatusConstants.SBOSC_Changed

            Case CalvoBex.SysConst.SysObjStatusConstants.SBOSC_Retrieved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SBOSC_Changed
            Case CalvoBex.SysConst.SysObjStatusConstants.SBOSC_Deleted

        End Select
    End Sub

End Class
