' Maps one row of the SvcInvoAcc table, which pairs an AccountID with an InvoiceID, onto an object
' that tracks its own edit status. LoadFromDB fills the fields through LoadDataFromDB and marks
' the object Full. Setting AccountID or InvoiceID to a new value then moves Full to Changed
' through ChangeObjStatus. SaveToDB picks insert or update SQL by that status, and Delete removes
' a row and then clears the object. All database work goes through G_objService, and public
' operations report failure by returning False and appending text to ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst


Public Class SvcInvoAcc : Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Changed updates, Full does nothing, and any other value fails.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failures append to this text, and nothing in this class resets it, so it can hold messages
    ''' from several earlier calls.
    ''' </summary>
    Private strErrorMsg As String
    '数据表中的字段
    Private lInvoAccID As Integer
    Private lAccountID As Integer
    Private lInvoiceID As Integer

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only a connected service is taken. Otherwise the current one stays.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigning here does not go through ChangeObjStatus, so a caller can force any
            ' status, including one SaveToDB rejects.
            If lObjStatus = Value Then
            Else
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property InvoAccID() As Integer
        Get
            Return lInvoAccID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one leaves the status alone, so a Full object with a
            ' new key still saves nothing, while a Changed one updates the row under the new key.
            lInvoAccID = Value
        End Set
    End Property
    Public Property AccountID() As Integer
        Get
            Return lAccountID
        End Get
        Set(ByVal Value As Integer)
            ' Writing the same value returns early, so it never marks a loaded object for update.
            If lAccountID = Value Then Exit Property
            lAccountID = Value
            '记录状态的处理
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property InvoiceID() As Integer
        Get
            Return lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceID = Value Then Exit Property
            lInvoiceID = Value
            '记录状态的处理
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' A negative lKey falls back to the current key; after ClearData that is -1 as well, so it
    ''' returns False without a message and without touching the data.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从数据库中读取一条记录到对象中

        On Error GoTo L1

        '如果没有给编号则采用当前编号
        If lKey < 0 Then lKey = lInvoAccID
        '若没有指定编号，则不执行
        If lKey < 0 Then Return False

        LoadFromDB = False

        '如果有数据库的联结则读取
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after the read succeeds, so a failed read never leaves a
                ' half-loaded key behind.
                lInvoAccID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '设定对象状态
        lObjStatus = SysObjStatusConstants.objStatusFull
        '完成
        Exit Function
' Any failure resets the object to a blank New one with key -1. The message keeps growing across
' failed calls.
L1:
        '发生错误，恢复到起始状态
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从数据库中读取一条记录作为新记录，不会影响当前的纪录
        '如果已经读过，就已经有了一个新数据了，故不要再读，否则原新记录会丢失
        If lKey < 0 Then lKey = lInvoAccID
        '若没有指定编号，则不执行
        If lKey < 0 Then Return False

        ' When this row is already held as Full, it is only marked New and InvoAccID becomes -1;
        ' the insert leaves it out and SaveToDB sets it.
        If lKey = lInvoAccID And lObjStatus = SysConst.SysObjStatusConstants.objStatusFull Then
            '读进来的数据已经在类中
            lInvoAccID = -1
            lObjStatus = SysConst.SysObjStatusConstants.objStatusNew
            Return True
        Else
            ' A failed load here runs ClearData, so the object's current values are lost too. For
            ' example, holding row 5 as Full, CopyFromDB(5) only flips the status, while
            ' CopyFromDB(8) reads row 8 and then drops its key.
            If LoadFromDB(lKey) Then
                '记录状态的处理
                lInvoAccID = -1
                lObjStatus = SysConst.SysObjStatusConstants.objStatusNew
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean

        Dim strSQLExp As String

        On Error GoTo L1

        If G_objService.DB_IsConnect() Then

            '入库
            Select Case lObjStatus

                Case SysObjStatusConstants.objStatusNew
                    strSQLExp = GetInsertSQL()
                    ' A result of 0 or less counts as failure, but the key already holds that
                    ' value and the status stays New, so calling again retries the insert.
                    lInvoAccID = G_objService.DB_GetInsertID(strSQLExp, False)
                    If lInvoAccID > 0 Then
                        lObjStatus = SysObjStatusConstants.objStatusFull
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.objStatusChanged
                    strSQLExp = GetUpdateSQL()
                    '修改数据库
                    If G_objService.DB_ExecUpdateSQL(strSQLExp, False) Then
                        lObjStatus = SysObjStatusConstants.objStatusFull
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing is written and the call still counts as success.
                Case SysObjStatusConstants.objStatusFull
                    '完整的数据不应该入库
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function

L1:
        ' The status is not changed on failure, so the same SaveToDB can be retried after the
        ' cause is dealt with.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' The row deleted need not be the one this object holds: with row 5 loaded, Delete(9) removes
    ''' row 9 and still clears this object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQLExp As String

        On Error GoTo L1

        '如果没有给编号则采用当前编号
        If lKey < 0 Then lKey = lInvoAccID
        '若没有指定编号，则不执行
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        '根据情况，修改数据库
        If G_objService.DB_IsConnect() Then
            ' lKey is an Integer already checked to be non-negative, so only digits enter the SQL
            ' text.
            strSQLExp = "Delete SvcInvoAcc Where InvoAccID= " & lKey
            '修改数据库
            If G_objService.DB_ExecUpdateSQL(strSQLExp, False) Then
                lObjStatus = SysObjStatusConstants.objStatusNew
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

        '初始化数据
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fields are written directly rather than through the property setters, so no status change
    ''' happens here; LoadFromDB sets Full afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean

        Dim rsData As ADODB.Recordset
        On Error GoTo L0

        ' Only the first returned row is read.
        rsData = G_objService.DB_ExecSelectSQL("Select * From SvcInvoAcc Where InvoAccID = " & lKey, False)
        ' An empty result returns False with no message, and LoadFromDB then clears the object.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        '写入到对象中
        lAccountID = G_objService.SB_MyVal(rsData.Fields("AccountID").Value)
        lInvoiceID = G_objService.SB_MyVal(rsData.Fields("InvoiceID").Value)
        rsData.Close()


        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was opened and is still open, so an error raised
        ' before the query returns or after the close does not fail again here.
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Used by SaveToDB only for Changed objects; the Where clause uses the current InvoAccID, so
    ''' it must still match the stored row.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQLExp As String

        ' For example, AccountID 7, InvoiceID 12 and key 5 give "Update SvcInvoAcc Set
        ' AccountID=7,InvoiceID=12 Where InvoAccID=5".
        strSQLExp = "Update SvcInvoAcc Set "
        strSQLExp = strSQLExp & "AccountID=" & lAccountID & ","
        strSQLExp = strSQLExp & "InvoiceID=" & lInvoiceID & ""
        strSQLExp = strSQLExp & " Where InvoAccID=" & lInvoAccID

        GetUpdateSQL = strSQLExp
    End Function

    ''' <summary>
    ''' InvoAccID is not in the column list, so the database supplies the new key that SaveToDB
    ''' reads back.
    ''' </summary>
    Public Function GetInsertSQL() As String

        Dim strSQLExp As String

        ' InvoiceID comes first here, unlike the field order. The values below follow the same
        ' order, so keep the two lists paired.
        strSQLExp = "Insert Into SvcInvoAcc ("
        strSQLExp = strSQLExp & "InvoiceID,"
        strSQLExp = strSQLExp & "AccountID"
        strSQLExp = strSQLExp & ") Values("
        strSQLExp = strSQLExp & lInvoiceID & ","
        strSQLExp = strSQLExp & lAccountID & ""
        strSQLExp = strSQLExp & ")"

        GetInsertSQL = strSQLExp
    End Function

    ''' <summary>
    ''' ErrorMessage is not reset here, so earlier failure text survives a clear.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        ' The value -1 marks every ID as unset, which LoadFromDB, CopyFromDB and Delete treat as
        ' no key given.
        lObjStatus = SysConst.SysObjStatusConstants.objStatusNew
        lInvoAccID = -1
        lAccountID = -1
        lInvoiceID = -1

    End Sub

    Private Sub SetDefaultNew()

        ' A new object therefore starts as New with every ID at -1, and saving it at once inserts
        ' a row with -1 in both columns.
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Same rule as for fee lines: only Full becomes Changed, and New and Empty are left as they
    ''' are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '对象状态变化
        Select Case lObjStatus
            Case SysObjStatusConstants.objStatusEmpty
            Case SysObjStatusConstants.objStatusNew
            Case SysObjStatusConstants.objStatusChanged
            ' After a load, changing AccountID from 7 to 8 makes the object Changed; a second
            ' change to 9 leaves it Changed, and one SaveToDB writes the latest values.
            Case SysObjStatusConstants.objStatusFull
                lObjStatus = SysConst.SysObjStatusConstants.objStatusChanged
        End Select
    End Sub

End Class
