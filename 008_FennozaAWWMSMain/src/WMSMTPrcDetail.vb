Imports CalvoBex.SysConst
Imports CalvoBex.SysFunc
Imports CalvoBex.SysBaseCargo

''' <summary>
''' Holds one component line of a processing job as fields that mirror a WMSMTPrcDetail row. Data
''' comes in through LoadFromDB or the setters and goes out through SaveToDB, and lObjStatus decides
''' whether a save inserts, updates or does nothing.
''' </summary>
Public Class WMSMTPrcDetail
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Save state. NEW1 makes SaveToDB insert, CHANGE makes it update, and BOTH means the fields
    ''' match the stored row. Any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.NEW1
    ''' <summary>
    ''' A failing operation either overwrites this with a fixed message or appends the current
    ''' runtime error description to it. A successful call leaves it as it is, so a message from an
    ''' earlier failure can still be here after a later success.
    ''' </summary>
    Private strErrorMsg As String = ""

    Public Sub New()
        ' A new object starts from ClearData's defaults, so its ID is -1 and its status is NEW1
        ' until it is loaded.
        SetDefaultNew()
    End Sub

    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected server is stored. When the server is refused, G_objService keeps its
        ' previous value and the caller gets False.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status here does not go through ChangeObjStatus, so a caller can force
            ' NEW1 to make the next SaveToDB insert a new row.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Primary key, where -1 means there is no stored row. It is filled by LoadFromDB or by the
    ''' insert in SaveToDB.
    ''' </summary>
    Private lWMSPrcDetailID As Integer

    Property WMSPrcDetailID() As Integer
        Get
            Return lWMSPrcDetailID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data setters, this one does not call ChangeObjStatus, so changing only
            ' the key never causes an update.
            lWMSPrcDetailID = Value
        End Set
    End Property
    ''' <summary>
    ''' Key of the owning WMSMTProcess row. WMSMTProcess.Delete removes detail lines by this column.
    ''' </summary>
    Private lWMSProcessID As Integer

    Property WMSProcessID() As Integer
        Get
            Return lWMSProcessID
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter compares before it assigns, so setting an equal value keeps a
            ' loaded object in BOTH and SaveToDB skips the write.
            If (lWMSProcessID <> Value) Then
                lWMSProcessID = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lPrcInnerType As Integer

    Property PrcInnerType() As Integer
        Get
            Return lPrcInnerType
        End Get
        Set(ByVal Value As Integer)
            If (lPrcInnerType <> Value) Then
                lPrcInnerType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lPrcDetailType As Integer

    Property PrcDetailType() As Integer
        Get
            Return lPrcDetailType
        End Get
        Set(ByVal Value As Integer)
            If (lPrcDetailType <> Value) Then
                lPrcDetailType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strSubCargoNo As String

    Property SubCargoNo() As String
        Get
            Return strSubCargoNo
        End Get
        Set(ByVal Value As String)
            If (strSubCargoNo <> Value) Then
                strSubCargoNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strSubPackageID As String

    Property SubPackageID() As String
        Get
            Return strSubPackageID
        End Get
        Set(ByVal Value As String)
            If (strSubPackageID <> Value) Then
                strSubPackageID = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private cSubCargoQty As Decimal

    Property SubCargoQty() As Decimal
        Get
            Return cSubCargoQty
        End Get
        Set(ByVal Value As Decimal)
            If (cSubCargoQty <> Value) Then
                cSubCargoQty = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strPrcDetailNote As String

    Property PrcDetailNote() As String
        Get
            Return strPrcDetailNote
        End Get
        Set(ByVal Value As String)
            If (strPrcDetailNote <> Value) Then
                strPrcDetailNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 按照附带的关键字从数据库建立当前对象
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bFlag As Boolean

        ' A negative argument, including the default -1, means "reload this object's own key". If
        ' that key is also negative, the function returns False without touching the fields or the
        ' error text.
        If lKey < 0 Then
            lKey = lWMSPrcDetailID
        End If
        If lKey < 0 Then
            Exit Function
        End If
        '读取数据
        bFlag = False
        If G_objService.DB_IsConnect Then
            ' The key is recorded only after every field was read, so a failed read never pairs a
            ' new key with old data.
            If LoadDataFromDB(lKey) Then
                lWMSPrcDetailID = lKey
                bFlag = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' This line is reached only on success. Marking the object BOTH keeps freshly loaded data
        ' from being written back by SaveToDB.
        lObjStatus = SysObjStatusConstants.BOTH
        LoadFromDB = bFlag
        Exit Function
' Every failure clears all fields back to their defaults (ID -1, status NEW1), so after a failed
' load the object behaves as a blank new record.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    '以上调用了下列代码

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bFlag As Boolean

        If lKey < 0 Then
            lKey = lWMSPrcDetailID
        End If
        If lKey < 0 Then Exit Function

        ' When this row is already loaded, the method only drops the ID to -1 and switches to NEW1
        ' without rereading. The next SaveToDB inserts and takes the new ID.
        If lKey = lWMSPrcDetailID And lObjStatus = SysObjStatusConstants.BOTH Then
            lWMSPrcDetailID = -1
            lObjStatus = SysObjStatusConstants.NEW1
            Return True
        End If

        bFlag = LoadFromDB(lKey)
        If bFlag Then
            ' After a fresh load the key is set to -1, leaving a copy of row lKey. For example,
            ' CopyFromDB(42) followed by SaveToDB inserts a new row with row 42's values and
            ' stores the new ID.
            lWMSPrcDetailID = -1
            lObjStatus = SysObjStatusConstants.NEW1
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bFlag As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.NEW1
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key. A result of 0 or
                    ' below is treated as a failed insert.
                    lWMSPrcDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If lWMSPrcDetailID > 0 Then
                        lObjStatus = SysObjStatusConstants.BOTH
                        bFlag = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.CHANGE
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.BOTH
                        bFlag = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so no SQL is sent and the call
                ' succeeds.
                Case SysObjStatusConstants.BOTH
                    bFlag = True
                ' Covers STOP and any other status, none of which can be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bFlag
        Exit Function
' The description of the current runtime error is appended after any fixed message that was set
' before the jump.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function


    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        '从数据库删除现关键字对应的数据 
        On Error GoTo L1
        Dim bFlag As Boolean
        Dim strSQL As String

        ' The caller may pass a key other than the object's own. The row with that key is deleted,
        ' and this object is still cleared afterwards.
        If lKey < 0 Then
            lKey = lWMSPrcDetailID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bFlag = False

        If G_objService.DB_IsConnect Then
            ' Only this single component line is deleted; the owning process row is left as it is.
            strSQL = "Delete From WMSMTPrcDetail Where WMSPrcDetailID= " & CStr(lKey)

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.NEW1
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


        ' After a successful delete the object is reset to a blank NEW1 record with ID -1, so
        ' saving it again would insert a new row.
        ClearData()
        Return bFlag
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        Dim bFlag As Boolean

        strSQL = "Select * From WMSMTPrcDetail Where WMSPrcDetailID = " & CStr(lKey)
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' When no row matches, the function leaves with its default False, which sends LoadFromDB
        ' to its clearing failure path.
        If rsTemp.EOF Then
            bFlag = False
            rsTemp.Close()
            Exit Function
        End If

        ' Fields are assigned one by one as they are read. If a conversion fails partway, control
        ' jumps to L0, and LoadFromDB then clears the partly filled object.
        bFlag = True

        'lWMSProcessID
        lWMSProcessID = G_objService.SB_MyVal(rsTemp.Fields("WMSProcessID").Value)

        'lPrcInnerType
        lPrcInnerType = G_objService.SB_MyVal(rsTemp.Fields("PrcInnerType").Value)

        'lPrcDetailType
        lPrcDetailType = G_objService.SB_MyVal(rsTemp.Fields("PrcDetailType").Value)

        'strSubCargoNo
        strSubCargoNo = G_objService.SB_MyTrim(rsTemp.Fields("SubCargoNo").Value)

        'strSubPackageID
        strSubPackageID = G_objService.SB_MyTrim(rsTemp.Fields("SubPackageID").Value)

        'cSubCargoQty
        cSubCargoQty = CDec(G_objService.SB_MyVal(rsTemp.Fields("SubCargoQty").Value))

        'strPrcDetailNote
        strPrcDetailNote = G_objService.SB_MyTrim(rsTemp.Fields("PrcDetailNote").Value)


        rsTemp.Close()
        LoadDataFromDB = bFlag
        Exit Function
L0:
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function


    ''' <summary>
    ''' Builds an UPDATE of every data column for the row with the current lWMSPrcDetailID, so the
    ''' key must already come from a load or an insert. String values pass through
    ''' SB_FormatSQLString inside single quotes, and numbers are written with CStr.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        'UPDATE SQL
        strSQL = "Update WMSMTPrcDetail Set "
        'lWMSProcessID
        strSQL = strSQL & "WMSProcessID=" & CStr(lWMSProcessID) & ","
        'lPrcInnerType
        strSQL = strSQL & "PrcInnerType=" & CStr(lPrcInnerType) & ","
        'lPrcDetailType
        strSQL = strSQL & "PrcDetailType=" & CStr(lPrcDetailType) & ","
        'strSubCargoNo
        strSQL = strSQL & "SubCargoNo='" & G_objService.SB_FormatSQLString(strSubCargoNo) & "',"
        'strSubPackageID
        strSQL = strSQL & "SubPackageID='" & G_objService.SB_FormatSQLString(strSubPackageID) & "',"
        'cSubCargoQty
        strSQL = strSQL & "SubCargoQty=" & CStr(cSubCargoQty) & ","
        'strPrcDetailNote
        strSQL = strSQL & "PrcDetailNote='" & G_objService.SB_FormatSQLString(strPrcDetailNote) & "'"

        strSQL = strSQL & " Where WMSPrcDetailID=" & CStr(lWMSPrcDetailID)

        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. The key column is left out
    ''' so the database assigns it, and DB_GetInsertID hands it back.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        'INSERT SQL
        strSQL = "Insert Into WMSMTPrcDetail ("
        strSQL = strSQL & "WMSProcessID,"
        strSQL = strSQL & "PrcInnerType,"
        strSQL = strSQL & "PrcDetailType,"
        strSQL = strSQL & "SubCargoNo,"
        strSQL = strSQL & "SubPackageID,"
        strSQL = strSQL & "SubCargoQty,"
        strSQL = strSQL & "PrcDetailNote"
        strSQL = strSQL & ") Values("
        'lWMSProcessID
        strSQL = strSQL & CStr(lWMSProcessID) & ","
        'lPrcInnerType
        strSQL = strSQL & CStr(lPrcInnerType) & ","
        'lPrcDetailType
        strSQL = strSQL & CStr(lPrcDetailType) & ","
        'strSubCargoNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubCargoNo) & "',"
        'strSubPackageID
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubPackageID) & "',"
        'cSubCargoQty
        strSQL = strSQL & CStr(cSubCargoQty) & ","
        'strPrcDetailNote
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcDetailNote) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function
    ''' <summary>
    ''' Defaults: ID and process ID are -1, the types and the quantity are 0, and the strings are
    ''' empty. The status goes back to NEW1 so the next save inserts.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.NEW1

        lWMSPrcDetailID = -1
        lWMSProcessID = -1
        lPrcInnerType = 0
        lPrcDetailType = 0
        strSubCargoNo = ""
        strSubPackageID = ""
        cSubCargoQty = 0
        strPrcDetailNote = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()

    End Sub

    ''' <summary>
    ''' 更新对象状态
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' Only an object in BOTH becomes CHANGE when a field is edited. A NEW1 record stays NEW1
        ' so it is still inserted, and CHANGE and STOP are left unchanged.
        Select Case lObjStatus
            Case SysObjStatusConstants.NEW1
                '不变
            Case SysObjStatusConstants.CHANGE
                '不变
            Case SysObjStatusConstants.BOTH
                lObjStatus = SysObjStatusConstants.CHANGE
            Case SysObjStatusConstants.STOP
                '不变
        End Select
    End Sub
End Class
