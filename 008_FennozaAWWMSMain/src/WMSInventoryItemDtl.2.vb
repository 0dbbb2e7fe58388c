' Maps one row of the WMSInventoryItemDtl table onto an object and keeps it in step with the
' database through the service held in G_objService. SetService must supply a connected service
' before any load, save or delete. LoadFromDB fills the fields from the row with a given key and
' marks the object as loaded. Any property setter that changes a value moves a loaded object to
' the modified state through ChangeObjStatus. SaveToDB then inserts or updates according to that
' state, CopyFromDB turns a loaded row into a new unsaved object, and Delete removes a row and
' resets the fields.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Each instance holds one inventory item detail row and its object status; failure messages build
''' up in strErrorMsg, readable through ErrorMessage.
''' </summary>
Public Class WMSInventoryItemDtl
    Inherits SysBaseCargo

    '仓库物料盘点细单 (Warehouse Inventory Item Detail)

    Private lObjStatus As SysObjStatusConstants = 0

    ''' <summary>
    ''' Error handlers append to this text rather than replace it, so a message from an earlier
    ''' failure stays in front of later ones.
    ''' </summary>
    Private strErrorMsg As String = ""

    '仓库物料盘点细单(Warehouse Inventory Item Detail)
    Private lInventoryItemDtlID As Integer '盘点物料细单ID
    ''' <summary>
    ''' The ID fields use -1 for "none" after ClearData, and the load and delete methods treat any
    ''' negative key as no key at all.
    ''' </summary>
    Private lInventoryID As Integer '盘点单ID
    Private lInventoryPalletID As Integer '盘点托盘单ID
    Private lInventoryPalletDtlID As Integer '盘点托盘细单ID
    Private lInItemDtlID As Integer '入库细单ID
    ''' <summary>
    ''' The two quantities start at 0 on a cleared object and are written to the database as plain
    ''' numbers.
    ''' </summary>
    Private lInItemDtlRestQty As Integer '入库细单剩余数量
    Private lInItemDtlRealQty As Integer '入库细单实际数量
    Private lCheckFlag As Integer '选中标志
    ''' <summary>
    ''' Both dates hold 1900-01-01 after ClearData until they are set or loaded.
    ''' </summary>
    Private dtCheckDate As Date '选中时间
    Private strCheckPersonNo As String '选中人
    Private dtMakingDate As Date '制单时间
    Private strMakingPersonNo As String '制单人
    Private strInItemDtlRealLoctionNo As String '入库细单实际库位编号
    Private lInItemDtlFromType As Integer '入库细单来源类型


    ''' <summary>
    ''' ClearData runs through SetDefaultNew, so a fresh object starts in the New state and SaveToDB
    ''' will insert it.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' G_objService is replaced only when the given service reports a live connection; otherwise
    ''' the previous service stays in place and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status here bypasses ChangeObjStatus, so a caller can force any state,
            ' for example Modify, to make SaveToDB issue an update.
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


    ''' <summary>
    ''' Unlike the other setters, changing the key does not call ChangeObjStatus, so it never marks
    ''' the object modified. The key is what SaveToDB's update and Delete use in their Where clause.
    ''' </summary>
    Public Property InventoryItemDtlID() As Integer
        Get
            InventoryItemDtlID = lInventoryItemDtlID
        End Get
        Set(ByVal Value As Integer)
            lInventoryItemDtlID = Value
        End Set
    End Property
    ''' <summary>
    ''' Each setter from here on writes only when the value really differs and then calls
    ''' ChangeObjStatus. Assigning the same value to a loaded object therefore leaves it in the
    ''' Loading state and SaveToDB does nothing.
    ''' </summary>
    Public Property InventoryID() As Integer
        Get
            InventoryID = lInventoryID
        End Get
        Set(ByVal Value As Integer)
            If lInventoryID <> Value Then
                lInventoryID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InventoryPalletID() As Integer
        Get
            InventoryPalletID = lInventoryPalletID
        End Get
        Set(ByVal Value As Integer)
            If lInventoryPalletID <> Value Then
                lInventoryPalletID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InventoryPalletDtlID() As Integer
        Get
            InventoryPalletDtlID = lInventoryPalletDtlID
        End Get
        Set(ByVal Value As Integer)
            If lInventoryPalletDtlID <> Value Then
                lInventoryPalletDtlID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemDtlID() As Integer
        Get
            InItemDtlID = lInItemDtlID
        End Get
        Set(ByVal Value As Integer)
            If lInItemDtlID <> Value Then
                lInItemDtlID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemDtlRestQty() As Integer
        Get
            InItemDtlRestQty = lInItemDtlRestQty
        End Get
        Set(ByVal Value As Integer)
            If lInItemDtlRestQty <> Value Then
                lInItemDtlRestQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemDtlRealQty() As Integer
        Get
            InItemDtlRealQty = lInItemDtlRealQty
        End Get
        Set(ByVal Value As Integer)
            If lInItemDtlRealQty <> Value Then
                lInItemDtlRealQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckFlag() As Integer
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckDate() As Date
        Get
            CheckDate = dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckPersonNo() As String
        Get
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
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
    Public Property MakingPersonNo() As String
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
    Public Property InItemDtlRealLoctionNo() As String
        Get
            InItemDtlRealLoctionNo = strInItemDtlRealLoctionNo
        End Get
        Set(ByVal Value As String)
            If strInItemDtlRealLoctionNo <> Value Then
                strInItemDtlRealLoctionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemDtlFromType() As Integer
        Get
            InItemDtlFromType = lInItemDtlFromType
        End Get
        Set(ByVal Value As Integer)
            If lInItemDtlFromType <> Value Then
                lInItemDtlFromType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loads by lKey, or by the object's own key when lKey is omitted. On success the fields hold
    ''' the row and the state is Loading; on any failure ClearData wipes the object and the function
    ''' returns False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        ' After ClearData the own key is -1, so calling this on a fresh object with no argument
        ' stops at the next line and returns False without a message.
        If lKey < 0 Then lKey = lInventoryItemDtlID
        If lKey < 0 Then Return False

        LoadFromDB = False

        ' LoadDataFromDB returns False when no row matches, and that failure is routed to the same
        ' handler as a thrown error.
        If G_objService.DB_IsConnect = True Then
            '从数据库装入数据
            If LoadDataFromDB(lKey) = False Then
                GoTo ErrorHandler
            End If

            '已经装入数库，赋于主键
            lInventoryItemDtlID = lKey
            LoadFromDB = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' The state is set only after the fields are filled. LoadDataFromDB writes the fields
        ' directly, not through the setters, so loading itself never marks the object modified.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoading

        Exit Function
ErrorHandler:
        '-- 出错处理函数不能被调用,否则就是下面原因
        '-- 1. 要么就是没有装入对象(is nothing);
        '-- 2. 要么一装入对象就出错，要么调用时出错。


        Call ClearData()
        ' ClearData runs first, so after a failed load the object is back in the New state with -1
        ' keys.
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    ''' <summary>
    ''' Produces an unsaved duplicate of a stored row: the fields keep the row's values, but the key
    ''' becomes -1 and the state New, so the next SaveToDB takes the insert branch.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lInventoryItemDtlID

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lInventoryItemDtlID And lObjStatus = SysObjStatusConstants.SysObjStatusLoading Then
            '已经装入
            lInventoryItemDtlID = -1
            ' Example: after LoadFromDB(42), CopyFromDB(42) skips the reload. It only sets the key
            ' to -1 and the state to New; a following SaveToDB inserts a second row with the same
            ' values under a new key.
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) = True Then
            '从新装入，消除原主键，以便于复盖数据库。
            lInventoryItemDtlID = -1
            ' When the key differs or the object is not in the Loading state, the row is read
            ' first, and a failed read leaves the object cleared with False returned.
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Acts on lObjStatus: New inserts, Modify updates by the current key, and Loading has nothing
    ''' to write. Any other state is reported as an error. Every error path leaves the return value
    ''' at its default of False.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        If G_objService.DB_IsConnect = True Then '--- 数据库已联接
            Dim strSQL As String

            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    '插入数据
                    lInventoryItemDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    ' DB_GetInsertID returns the key of the inserted row. Only a positive key
                    ' counts as success, and it becomes the object's key, so later saves update
                    ' that same row.
                    If lInventoryItemDtlID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoading
                        SaveToDB = True

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                ' The update is built from all fields and targets the row whose key is
                ' lInventoryItemDtlID. It relies on the key having been set by a load or an
                ' earlier insert.
                Case SysObjStatusConstants.SysObjStatusModify
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoading
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                ' A loaded, unchanged object needs no statement, so True is returned without
                ' touching the database.
                Case SysObjStatusConstants.SysObjStatusLoading
                    SaveToDB = True
                ' This includes SysObjStatusQuiting and any other value forced in through the
                ' ObjStatus setter.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Exit Function
' Only the message is recorded here; the state is left as it was, so a failed insert or update can
' be retried by calling SaveToDB again.
ErrorHandler:
        '-- 可能有二个原因引起：
        '-- 1. 数据库新增数据时，执行SQL语法失败。
        '-- 2. 更新数据时,.....

        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    '删除记录
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Deletes the row with the given key, or this object's own key when lKey is omitted. After
        ' a successful delete this object is cleared even if the deleted key was not its own.
        Dim strSQL As String

        On Error GoTo ErrorHandler

        '如果没有指定主键，则采用已经装入的主键
        If lKey < 0 Then lKey = lInventoryItemDtlID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer and is concatenated into the statement as a number.
            strSQL = "Delete From WMSInventoryItemDtl Where InventoryItemDtlID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' ClearData below also sets the New state, so a later SaveToDB of the same object
                ' would insert rather than update.
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Reached only after the delete succeeded; the failure paths jump past it and leave the
        ' fields untouched.
        Call ClearData()

        Exit Function
ErrorHandler:
        '-- 可能有二个原因引起：
        '-- 1. 数据库删除数据时，执行SQL语法失败或连结数据库失败，连结数据库时连结数据库时出错。

        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    ''' <summary>
    ''' Reads the single row for lKey into the fields. It returns False with nothing changed when no
    ''' row exists, and sets no object state; LoadFromDB does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset

        On Error GoTo ErrorHandler

        rsData = G_objService.DB_ExecSelectSQL("Select * From WMSInventoryItemDtl Where InventoryItemDtlID = " & lKey, False)

        ' The recordset is closed before leaving so that the empty result does not stay open.
        If rsData.EOF = True Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' Numbers go through SB_MyVal, dates through DB_MyDate and text through SB_MyTrim before
        ' assignment, so conversion of null or odd field values is left to the service.
        lInventoryItemDtlID = G_objService.SB_MyVal(rsData.Fields("InventoryItemDtlID").Value)
        lInventoryID = G_objService.SB_MyVal(rsData.Fields("InventoryID").Value)
        lInventoryPalletID = G_objService.SB_MyVal(rsData.Fields("InventoryPalletID").Value)
        lInventoryPalletDtlID = G_objService.SB_MyVal(rsData.Fields("InventoryPalletDtlID").Value)
        lInItemDtlID = G_objService.SB_MyVal(rsData.Fields("InItemDtlID").Value)
        lInItemDtlRestQty = G_objService.SB_MyVal(rsData.Fields("InItemDtlRestQty").Value)
        lInItemDtlRealQty = G_objService.SB_MyVal(rsData.Fields("InItemDtlRealQty").Value)
        lCheckFlag = G_objService.SB_MyVal(rsData.Fields("CheckFlag").Value)
        dtCheckDate = G_objService.DB_MyDate(rsData.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rsData.Fields("CheckPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        strInItemDtlRealLoctionNo = G_objService.SB_MyTrim(rsData.Fields("InItemDtlRealLoctionNo").Value)
        lInItemDtlFromType = G_objService.SB_MyVal(rsData.Fields("InItemDtlFromType").Value)
        rsData.Close()



        Exit Function
ErrorHandler:

        LoadDataFromDB = False
        ' The recordset may be Nothing if the select itself failed, or already closed, so both are
        ' checked before closing.
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    ''' <summary>
    ''' Every column except the key is written back, so an update always overwrites the whole row
    ''' with the current field values, not only those that changed.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSInventoryItemDtl Set "
        strSQL = strSQL & "InventoryID=" & lInventoryID & ","
        strSQL = strSQL & "InventoryPalletID=" & lInventoryPalletID & ","
        strSQL = strSQL & "InventoryPalletDtlID=" & lInventoryPalletDtlID & ","
        strSQL = strSQL & "InItemDtlID=" & lInItemDtlID & ","
        strSQL = strSQL & "InItemDtlRestQty=" & lInItemDtlRestQty & ","
        strSQL = strSQL & "InItemDtlRealQty=" & lInItemDtlRealQty & ","
        strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form; a cleared date becomes
        ' '1900-01-01 00:00:00'.
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Text values pass through SB_FormatSQLString before being put between single quotes.
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "InItemDtlRealLoctionNo='" & G_objService.SB_FormatSQLString(strInItemDtlRealLoctionNo) & "',"
        strSQL = strSQL & "InItemDtlFromType=" & lInItemDtlFromType & ""
        ' Example: with key 42 the statement ends in " Where InventoryItemDtlID=42".
        strSQL = strSQL & " Where InventoryItemDtlID=" & lInventoryItemDtlID
        GetUpdateSQL = strSQL

    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The key column is left out of the insert. SaveToDB takes the new key from DB_GetInsertID
        ' instead.
        strSQL = "Insert Into WMSInventoryItemDtl ("

        '以下要入数据的字段和数据库中的字段对应。

        strSQL = strSQL & "InventoryID,"
        strSQL = strSQL & "InventoryPalletID,"
        strSQL = strSQL & "InventoryPalletDtlID,"
        strSQL = strSQL & "InItemDtlID,"
        strSQL = strSQL & "InItemDtlRestQty,"
        strSQL = strSQL & "InItemDtlRealQty,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "InItemDtlRealLoctionNo,"
        strSQL = strSQL & "InItemDtlFromType"

        strSQL = strSQL & ") Values("
        ' The values must follow the same order as the column list above; adding a column means
        ' adding it in both places at the same position.
        strSQL = strSQL & lInventoryID & ","
        strSQL = strSQL & lInventoryPalletID & ","
        strSQL = strSQL & lInventoryPalletDtlID & ","
        strSQL = strSQL & lInItemDtlID & ","
        strSQL = strSQL & lInItemDtlRestQty & ","
        strSQL = strSQL & lInItemDtlRealQty & ","
        strSQL = strSQL & lCheckFlag & ","
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemDtlRealLoctionNo) & "',"
        strSQL = strSQL & lInItemDtlFromType & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    '清除裘象数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        '阿量初始化
        lObjStatus = SysObjStatusConstants.SysObjStatusNew

        '清除数值 仓库物料盘点细单(Warehouse Inventory Item Detail)
        lInventoryItemDtlID = -1
        ' The state is set to New and the key to -1 before the other fields, so after a clear
        ' SaveToDB inserts and the load and delete defaults find no key.
        lInventoryID = -1
        lInventoryPalletID = -1
        lInventoryPalletDtlID = -1
        lInItemDtlID = -1
        ' Quantities, the flag and the source type reset to 0, while the linked IDs reset to -1.
        lInItemDtlRestQty = 0
        lInItemDtlRealQty = 0
        lCheckFlag = 0
        ' CDate parses this literal into the placeholder date used when no real date is set.
        dtCheckDate = CDate("1900-01-01")
        strCheckPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strInItemDtlRealLoctionNo = ""
        lInItemDtlFromType = 0
    End Sub

    ''' <summary>
    ''' Called only from the constructor, so a new object gets the same defaults as a cleared one.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only a loaded object moves to Modify. New objects stay New so they are still inserted, and
    ''' Modify and Quiting stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
                '新对象不用改变。
            Case SysObjStatusConstants.SysObjStatusModify
                '已经是改变状态，也不用改变。
            Case SysObjStatusConstants.SysObjStatusLoading
                ' Example: after LoadFromDB, setting CheckFlag from 0 to 1 switches the state to
                ' Modify, so the next SaveToDB issues an update instead of returning straight
                ' away.
                lObjStatus = SysObjStatusConstants.SysObjStatusModify
            Case SysObjStatusConstants.SysObjStatusQuiting
                '离开状态，不用改变。
        End Select

    End Sub


End Class
