' Keeps one row of the StkWorker table in memory and moves it to and from the database through the
' shared G_objService connection, which SetService must set first. A status field ties the parts
' together. New or cleared objects start as NEW. A successful load or save makes them READ.
' Changing any data property on a READ object makes it MODIFY. SaveToDB uses that status to choose
' between an INSERT, an UPDATE, or doing nothing. Failures append text to ErrorMessage, which is
' never cleared.
Option Explicit On
Imports System
Imports ADODB
Imports CalvoBex
Public Class StkWorker
    '成员变量定义
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants '对象状态
    Private strErrorMsg As String '错误信息
    ''' <summary>
    ''' -1 means the object is not tied to a stored row; ClearData sets it and CopyFromDB resets it
    ''' to this.
    ''' </summary>
    Private lWorkerID As Integer 'WorkerID

    Private lOrderBillID As Integer 'OrderBillID
    Private lConBillID As Integer 'ConBillID
    Private lStkInMainID As Integer 'StkInMainID
    Private lStkOutMainID As Integer 'StkOutMainID
    Private lWorkerType As Integer 'WorkerType
    Private strWorkerNo As String 'WorkerNo
    Private cWorkCount As Decimal 'WorkCount
    Private strWorkerNote As String 'WorkerNote

#Region " 基本方法 "

    Public Sub New()

        ' Starts every instance as NEW, with ID fields at -1 and empty text, so a first SaveToDB
        ' inserts a row.
        SetDefaultNew()

    End Sub

#End Region

#Region "共享方法和属性"

    '设置连接对象
    Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        ' Takes the server object only when it reports a live connection, so a disconnected server
        ' never replaces the current shared one.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function


#End Region

#Region " 公共属性定义 "

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Sets the status directly, with no check of the transition, so callers can force an
            ' INSERT or UPDATE on the next save.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If

        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '属性定义
    Public Property WorkerID() As Integer
        Get
            WorkerID = lWorkerID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key alone does not mark the object modified, so a save may do nothing
            ' until a data field changes.
            lWorkerID = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get

        Set(ByVal Value As Integer)
            ' The guard means assigning the same value leaves a READ object READ, so the next save
            ' issues no UPDATE.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get

        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property StkInMainID() As Integer
        Get
            StkInMainID = lStkInMainID
        End Get

        Set(ByVal Value As Integer)
            If lStkInMainID <> Value Then
                lStkInMainID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property StkOutMainID() As Integer
        Get
            StkOutMainID = lStkOutMainID
        End Get

        Set(ByVal Value As Integer)
            If lStkOutMainID <> Value Then
                lStkOutMainID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property WorkerType() As Integer
        Get
            WorkerType = lWorkerType
        End Get

        Set(ByVal Value As Integer)
            If lWorkerType <> Value Then
                lWorkerType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property WorkerNo() As String
        Get
            WorkerNo = strWorkerNo
        End Get

        Set(ByVal Value As String)
            ' Compares strings with VB's <> operator before marking the object changed.
            If strWorkerNo <> Value Then
                strWorkerNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property WorkCount() As Decimal
        Get
            WorkCount = cWorkCount
        End Get

        Set(ByVal Value As Decimal)
            If cWorkCount <> Value Then
                cWorkCount = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property WorkerNote() As String
        Get
            WorkerNote = strWorkerNote
        End Get

        Set(ByVal Value As String)
            If strWorkerNote <> Value Then
                strWorkerNote = Value
                ChangeObjStatus()
            End If

        End Set
    End Property
#End Region

#Region " 公共方法定义 "

    Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        Dim bLoad As Boolean

        On Error GoTo L1

        '装载默认定制
        If lKey < 0 Then lKey = lWorkerID
        ' With no argument, the current WorkerID is used; a fresh object has -1, so this returns
        ' False without querying or touching the error text.
        If lKey < 0 Then Return False

        bLoad = False

        If G_objService.DB_IsConnect Then

            ' LoadDataFromDB fills the data fields, but the key and status are set here only after
            ' it succeeds.
            If Me.LoadDataFromDB(lKey) Then
                lWorkerID = lKey

                bLoad = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Marks the loaded data as matching the database, so later property changes turn it into
        ' MODIFY.
        lObjStatus = SysConst.SysObjStatusConstants.OSTATUS_READ

        Return bLoad

L1:
        ' Any failure wipes the object back to a NEW, empty state, so a failed load never leaves
        ' data from an earlier row behind.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean

        If lKey < 0 Then lKey = lWorkerID
        If lKey < 0 Then Return False

        ' When the requested row is already loaded and unchanged, there is no query. The object is
        ' detached so that the next save inserts a duplicate row under a new ID. For example, if
        ' row 7 is loaded, CopyFromDB(7) leaves WorkerID at -1 and the status at NEW.
        If lKey = lWorkerID And lObjStatus = SysConst.SysObjStatusConstants.OSTATUS_READ Then
            lWorkerID = -1
            lObjStatus = SysConst.SysObjStatusConstants.OSTATUS_NEW
            Return True
        Else
            If Me.LoadFromDB(lKey) Then
                lWorkerID = -1
                lObjStatus = SysConst.SysObjStatusConstants.OSTATUS_NEW
                Return True
            Else
                Return False
            End If
        End If

    End Function

    Public Function SaveToDB() As Boolean
        Dim sSql As String

        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.OSTATUS_NEW
                    sSql = GetInsertSQL()
                    ' The new key comes from the database, because the INSERT leaves WorkerID out.
                    ' A result of 0 or less counts as a failed insert.
                    lWorkerID = G_objService.DB_GetInsertID(sSql)
                    If lWorkerID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.OSTATUS_READ
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.OSTATUS_MODIFY
                    sSql = GetUpdateSQL()
                    ' The UPDATE targets the current WorkerID, so the object must have been loaded
                    ' or saved first.
                    If G_objService.DB_ExecUpdateSQL(sSql) Then
                        lObjStatus = SysConst.SysObjStatusConstants.OSTATUS_READ
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.OSTATUS_READ
                    ' Nothing has changed since the last load or save, so this counts as success
                    ' without going to the database.
                    SaveToDB = True
                Case Else
                    ' This catches DELETE and any other value that ObjStatus was set to directly.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        Dim sSql As String

        On Error GoTo L1

        ' Any key can be deleted, but the object is cleared afterward either way, even when the
        ' key is not the one it holds.
        If lKey < 0 Then lKey = lWorkerID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' Builds the WHERE clause from the numeric key, so only a row with exactly that
            ' WorkerID is removed.
            sSql = "Delete From StkWorker" & " Where WorkerID= " & lKey

            If G_objService.DB_ExecUpdateSQL(sSql) Then
                lObjStatus = SysConst.SysObjStatusConstants.OSTATUS_NEW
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

        ' Resets every field and sets WorkerID to -1, so saving again afterward would insert a new
        ' row.
        ClearData()

        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function


#End Region

#Region "私有函数和子过程定义"

    '装入数据
    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        Dim sSql As String
        Dim bLoadData As Boolean
        Dim rsTmp As Recordset

        On Error GoTo L0

        ' The key is a Long that goes straight into the SQL, so no quoting is needed.
        sSql = "Select * From StkWorker Where WorkerID = " & lKey

        rsTmp = G_objService.DB_ExecSelectSQL(sSql)

        ' EOF right after the query means no row has this WorkerID. The result is then False with
        ' no error text added, and LoadFromDB clears the object.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            Exit Function
        End If

        bLoadData = True

        ' Each column is read by name, so renaming a table column breaks the load at run time and
        ' sends it to the error handler.
        lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
        lConBillID = G_objService.SB_MyVal(rsTmp.Fields("ConBillID").Value)
        lStkInMainID = G_objService.SB_MyVal(rsTmp.Fields("StkInMainID").Value)
        lStkOutMainID = G_objService.SB_MyVal(rsTmp.Fields("StkOutMainID").Value)
        lWorkerType = G_objService.SB_MyVal(rsTmp.Fields("WorkerType").Value)
        ' Text columns go through SB_MyTrim and numeric columns through SB_MyVal before they are
        ' stored in the fields.
        strWorkerNo = G_objService.SB_MyTrim(rsTmp.Fields("WorkerNo").Value)
        cWorkCount = G_objService.SB_MyVal(rsTmp.Fields("WorkCount").Value)
        strWorkerNote = G_objService.SB_MyTrim(rsTmp.Fields("WorkerNote").Value)

        LoadDataFromDB = True

        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String
        Dim sSql As String

        ' Numeric fields go into the statement as bare literals, while the text fields are quoted
        ' after SB_FormatSQLString. Every column except the key is written, whichever ones
        ' actually changed.
        sSql = "Update StkWorker Set "
        sSql = sSql & "OrderBillID=" & lOrderBillID & ","
        sSql = sSql & "ConBillID=" & lConBillID & ","
        sSql = sSql & "StkInMainID=" & lStkInMainID & ","
        sSql = sSql & "StkOutMainID=" & lStkOutMainID & ","
        sSql = sSql & "WorkerType=" & lWorkerType & ","
        sSql = sSql & "WorkerNo='" & G_objService.SB_FormatSQLString(strWorkerNo) & "',"
        sSql = sSql & "WorkCount=" & cWorkCount & ","
        sSql = sSql & "WorkerNote='" & G_objService.SB_FormatSQLString(strWorkerNote) & "'"
        ' For example, with WorkerID 5 the statement ends with Where WorkerID=5, so exactly one
        ' row is changed.
        sSql = sSql & " Where WorkerID=" & lWorkerID

        GetUpdateSQL = sSql

    End Function

    Private Function GetInsertSQL() As String
        Dim sSql As String

        ' WorkerID is left out of the column list so that the database assigns it and
        ' DB_GetInsertID returns it.
        sSql = "Insert Into StkWorker ("

        sSql = sSql & "OrderBillID,"
        sSql = sSql & "ConBillID,"
        sSql = sSql & "StkInMainID,"
        sSql = sSql & "StkOutMainID,"
        sSql = sSql & "WorkerType,"
        sSql = sSql & "WorkerNo,"
        sSql = sSql & "WorkCount,"
        sSql = sSql & "WorkerNote"

        sSql = sSql & ") Values("

        ' The values must stay in the same order as the column list above, because the positions
        ' match one to one.
        sSql = sSql & lOrderBillID & ","
        sSql = sSql & lConBillID & ","
        sSql = sSql & lStkInMainID & ","
        sSql = sSql & lStkOutMainID & ","
        sSql = sSql & lWorkerType & ","
        sSql = sSql & "'" & G_objService.SB_FormatSQLString(strWorkerNo) & "',"
        sSql = sSql & cWorkCount & ","
        sSql = sSql & "'" & G_objService.SB_FormatSQLString(strWorkerNote) & "'"

        sSql = sSql & ")"

        GetInsertSQL = sSql

    End Function

    '初始化数据
    Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Besides resetting the fields, this makes the object NEW, so LoadFromDB's error path and
        ' Delete both leave it ready to insert.
        lObjStatus = SysConst.SysObjStatusConstants.OSTATUS_NEW
        lWorkerID = -1

        ' The ID references use -1 for "none", while WorkerType and WorkCount use 0.
        lOrderBillID = -1
        lConBillID = -1
        lStkInMainID = -1
        lStkOutMainID = -1
        lWorkerType = 0
        strWorkerNo = ""
        cWorkCount = 0
        strWorkerNote = ""

    End Sub

    '定义默认对象
    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    '根据对象更新状态
    Private Sub ChangeObjStatus()

        ' Only READ moves to MODIFY. NEW stays NEW, so an unsaved object is still inserted rather
        ' than updated, and MODIFY and DELETE stay as they are.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OSTATUS_NEW
                '=0，添加状态

            Case SysConst.SysObjStatusConstants.OSTATUS_MODIFY
                '=2，修改状态

            Case SysConst.SysObjStatusConstants.OSTATUS_READ
                '=1，只读状态
                lObjStatus = SysConst.SysObjStatusConstants.OSTATUS_MODIFY

            Case SysConst.SysObjStatusConstants.OSTATUS_DELETE
                '=3，删除状态

        End Select

    End Sub

#End Region

End Class
