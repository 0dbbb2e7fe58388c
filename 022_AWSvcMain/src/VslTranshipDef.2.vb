' Holds one row of the VslTranshipDef table in memory and moves it to and from the database
' through the service object given to SetService. The row holds the transhipment type, the loading
' and delivery port numbers, the expected delay days, a note, the destination agent number and the
' LCL fee. LoadFromDB reads a row by key into the fields and marks the object stsNormal. A
' property setter that really changes a value moves the object to stsChanged. SaveToDB then
' inserts (stsNew) or updates (stsChanged) and returns the object to stsNormal. CopyFromDB turns a
' loaded row into an unsaved new one by dropping the ID to -1, and Delete removes the row and
' clears the object, with failures reported as a False return plus ErrorMessage text.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class VslTranshipDef
    Inherits SysBaseCargo

    '================定义成员变量================
    Private lObjStatus As SysObjStatusConstants   '对象状态
    ''' <summary>
    ''' The error handlers below append to this text instead of replacing it, and ClearData does not
    ''' reset it, so the message can still hold text from earlier failed calls.
    ''' </summary>
    Private strErrorMsg As String       '存贮错误信息

    '***************************************************************************
    '*这里是应不同客户需要所新增或者更改的
    '***************************************************************************
    Private lTranshipDefID      As Int32 '中转配置编号
    Private lTranshipType		As Int32 '中转类型 DropDownList
    Private strLoadingPortNo		As String  '装货港 Button_Option('05')
    Private strDeliveryPortNo		As String  '卸货港  Button_Option('05')
    Private lDaysDef		    As Int32 '预计延误
    Private strTranshipNote		As String  '中转说明
    Private strDestAgentNo		As String '中转地代理 CustBaseInfo('01')
    Private cFeeLCL		        As Decimal 'LCL收费

    Public Sub New()
        MyBase.New()
        ' Construction runs ClearData, so a fresh object is stsNew with ID -1 and empty or zero
        ' fields, ready for SaveToDB to insert.
        SetDefaultNew()
    End Sub

    '================公共接口代码================

    '设置服务
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' Only a connected service is accepted; when DB_IsConnect is false the previously held
        ' service is kept and False is returned.
        If objSvc.DB_IsConnect Then
            Me.G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status directly skips ChangeObjStatus, so a caller can force any state,
            ' for example stsChanged to make SaveToDB issue an update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '返回错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '***************************************************************************
    '*这里是应不同客户需要所新增或者更改的
    '***************************************************************************
    '中转配置编号
    Public Property TranshipDefID() As Int32
        Get
            TranshipDefID = lTranshipDefID
        End Get
        Set(ByVal Value As Int32)
            ' The ID setter does not mark the object changed; it only chooses the key that
            ' LoadFromDB, CopyFromDB and Delete use when called with no argument, e.g.
            ' TranshipDefID = 12 then LoadFromDB() reads row 12.
            lTranshipDefID = Value
        End Set
    End Property
    '中转类型 DropDownList
    Public Property TranshipType() As Int32
        Get
            TranshipType = lTranshipType
        End Get
        Set(ByVal Value As Int32)
            ' Each setter marks the object dirty only when the value differs, so assigning the
            ' same value keeps stsNormal and SaveToDB skips the write; VB string comparison treats
            ' Nothing and "" as equal here.
            If lTranshipType <> Value Then
                lTranshipType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '装货港 Button_Option('05')
    Public Property LoadingPortNo() As String
        Get
            LoadingPortNo = strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadingPortNo <> Value Then
                strLoadingPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '卸货港  Button_Option('05')
    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '预计延误
    Public Property DaysDef() As Int32
        Get
            DaysDef = lDaysDef
        End Get
        Set(ByVal Value As Int32)
            If lDaysDef <> Value Then
                lDaysDef = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '中转说明
    Public Property TranshipNote() As String
        Get
            TranshipNote = strTranshipNote
        End Get
        Set(ByVal Value As String)
            If strTranshipNote <> Value Then
                strTranshipNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '中转地代理 CustBaseInfo('01')
    Public Property DestAgentNo() As String
        Get
            DestAgentNo = strDestAgentNo
        End Get
        Set(ByVal Value As String)
            If strDestAgentNo <> Value Then
                strDestAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'LCL收费
    Public Property FeeLCL() As Decimal
        Get
            FeeLCL = cFeeLCL
        End Get
        Set(ByVal Value As Decimal)
            If cFeeLCL <> Value Then
                cFeeLCL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '***************************************************************************

    '装入一个单证,并设置对象的状态为stsNormal
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo errproc
        Dim bGet As Boolean

        ' A negative argument, the default -1, falls back to the current ID; if that is also
        ' negative, as on a new object, False is returned with no error text. Key 0 is not
        ' rejected and is queried.
        If lKey < 0 Then lKey = lTranshipDefID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        bGet = False

        If G_objService.DB_IsConnect Then
            ' The ID is taken from the key only after the row is found, so a missing row leaves
            ' the ID and status as they were and returns False without error text.
            If LoadDataFromDB(lKey) Then
                lTranshipDefID = lKey
                bGet = True
            Else
                Exit Function
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        lObjStatus = SysObjStatusConstants.stsNormal '状态设置为读出 
        LoadFromDB = bGet
        Exit Function
errproc:
        ' A runtime error resets the object through ClearData, so a failed load leaves a blank
        ' stsNew object rather than a half-filled one.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '从数据库中拷贝一个单证到对象，此时的对象状态为stsNew	
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim bRet As Boolean

        If lKey < 0 Then lKey = lTranshipDefID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        ' When this key is already loaded and unmodified, the copy is made in memory without a
        ' read. As on the reload path, the ID drops to -1 and stsNew makes SaveToDB insert.
        bRet = (lKey = lTranshipDefID) And (lObjStatus = SysObjStatusConstants.stsNormal)
        If bRet Then
            lTranshipDefID = -1
            lObjStatus = SysObjStatusConstants.stsNew
            CopyFromDB = True
            Exit Function
        End If

        ' When the key differs or the object holds unsaved edits (stsChanged), the row is read
        ' again, so those edits are replaced by the stored values before the copy becomes a new
        ' record.
        bRet = LoadFromDB(lKey)
        If bRet Then
            lTranshipDefID = -1
            lObjStatus = SysObjStatusConstants.stsNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    '保存对象内容到数据库,如果对象状态为stsNew,则新增一个状态
    '如果对象状态为stsChanged,则更新一个记录,成功后,对象的状态设置为stsNormal
    Public Function SaveToDB() As Boolean
        On Error GoTo errproc
        Dim bSuccess As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.stsNew
                    strSQL = GetInsertSQL()
                    ' The insert returns the new key, which becomes the object's ID; a value of 0
                    ' or less counts as failure and leaves the status stsNew, so a later SaveToDB
                    ' tries the insert again.
                    lTranshipDefID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTranshipDefID > 0 Then
                        lObjStatus = SysObjStatusConstants.stsNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Exit Function
                    End If

                Case SysObjStatusConstants.stsChanged
                    ' The update targets the current ID, so stsChanged is normally reached from a
                    ' loaded stsNormal object whose ID names a real row; on failure the status
                    ' stays stsChanged.
                    strSQL = GetUpdateSQL()
                    bSuccess = G_objService.DB_ExecUpdateSQL(strSQL, False)
                    If bSuccess Then
                        lObjStatus = SysObjStatusConstants.stsNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Exit Function
                    End If

                Case SysObjStatusConstants.stsNormal
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Exit Function
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        Exit Function
errproc:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '从数据库中删除一个单证
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo errproc
        Dim strSQL As String

        If lKey < 0 Then lKey = lTranshipDefID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect Then
            strSQL = "Delete From VslTranshipDef "
            ' The key is appended as a number, e.g. key 7 gives "Delete From VslTranshipDef Where
            ' TranshipDefID= 7".
            strSQL = strSQL & "Where TranshipDefID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' On success ClearData below then resets the object to a blank stsNew state with
                ' ID -1, replacing this stsInvalid.
                lObjStatus = SysObjStatusConstants.stsInvalid
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Exit Function
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        Call ClearData()
        Exit Function
errproc:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '私有函数,从数据库中读数据到对象中
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo errproc
        Dim strSQL As String
        Dim tbTmp As Recordset   '定义一个临时的Recordset

        strSQL = "Select * From VslTranshipDef "
        strSQL = strSQL & "Where TranshipDefID = " & lKey

        ' An empty recordset means no row for this key; it is closed and False is returned without
        ' error text, which LoadFromDB passes on.
        tbTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If tbTmp.EOF Then
            LoadDataFromDB = False
            tbTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        With tbTmp
            ' The ID column is not read here, because LoadFromDB assigns the key after success;
            ' each value passes through the service's SB_MyVal or SB_MyTrim before it is stored.
            lTranshipType = G_objService.SB_MyVal(.Fields("TranshipType").Value)
            strLoadingPortNo = G_objService.SB_MyTrim(.Fields("LoadingPortNo").Value)
            strDeliveryPortNo = G_objService.SB_MyTrim(.Fields("DeliveryPortNo").Value)
            lDaysDef = G_objService.SB_MyVal(.Fields("DaysDef").Value)
            strTranshipNote = G_objService.SB_MyTrim(.Fields("TranshipNote").Value)
            strDestAgentNo = G_objService.SB_MyTrim(.Fields("DestAgentNo").Value)
            cFeeLCL = G_objService.SB_MyVal(.Fields("FeeLCL").Value)
            tbTmp.Close()
        End With
        Exit Function
errproc:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is still open, since the error may come
        ' before the query returns or after the normal Close.
        If Not tbTmp Is Nothing AndAlso tbTmp.State <> ObjectStateEnum.adStateClosed Then tbTmp.Close()
        LoadDataFromDB = False
    End Function

    '私有函数,返回一个SQL_Update语句
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update VslTranshipDef Set "
        ' Numbers go in unquoted and text goes in single quotes after SB_FormatSQLString; e.g.
        ' TranshipType 2 and DaysDef 3 produce "TranshipType=2,...,DaysDef=3,".
        strSQL = strSQL & "TranshipType=" & lTranshipType & ","
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "DaysDef=" & lDaysDef & ","
        strSQL = strSQL & "TranshipNote='" & G_objService.SB_FormatSQLString(strTranshipNote) & "',"
        strSQL = strSQL & "DestAgentNo='" & G_objService.SB_FormatSQLString(strDestAgentNo) & "',"
        strSQL = strSQL & "FeeLCL=" & cFeeLCL & ""
        strSQL = strSQL & " Where TranshipDefID=" & lTranshipDefID
        GetUpdateSQL = strSQL
    End Function

    '私有函数,返回一个SQL_Insert语句
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The key column is not listed; SaveToDB takes the new key from DB_GetInsertID.
        strSQL = "Insert Into VslTranshipDef ("
        strSQL = strSQL & "TranshipType,"
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "DaysDef,"
        strSQL = strSQL & "TranshipNote,"
        strSQL = strSQL & "DestAgentNo,"
        strSQL = strSQL & "FeeLCL"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "" & lTranshipType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "" & lDaysDef & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTranshipNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestAgentNo) & "',"
        strSQL = strSQL & "" & cFeeLCL & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清除对象的属性内容
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting to stsNew with ID -1 makes the next SaveToDB an insert; the numeric fields
        ' assigned Nothing become 0.
        lObjStatus = SysObjStatusConstants.stsNew
        lTranshipDefID = -1
        lTranshipType = Nothing
        strLoadingPortNo = ""
        strDeliveryPortNo = ""
        lDaysDef = Nothing
        strTranshipNote = ""
        strDestAgentNo = ""
        cFeeLCL = Nothing
    End Sub

    '私有函数,设置对象的缺省值
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    '私有函数,改变对象状态
    Private Sub ChangeObjStatus()
        ' Only stsNormal moves to stsChanged; stsNew stays so an unsaved object is still inserted,
        ' and stsInvalid stays so SaveToDB keeps refusing it.
        Select Case lObjStatus
            Case SysObjStatusConstants.stsNew
            Case SysObjStatusConstants.stsChanged
            Case SysObjStatusConstants.stsNormal
                lObjStatus = SysObjStatusConstants.stsChanged
            Case SysObjStatusConstants.stsInvalid
        End Select
    End Sub

End Class
