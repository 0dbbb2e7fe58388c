' Represents one row of the MyStoreInPreItem table as an editable object. LoadFromDB fills the
' private fields from a select, property setters change them and move the status from Normal to
' Changed, and SaveToDB picks an insert or an update from that status. SetService must be called
' first, because every database method goes through the G_objService it stores. ClearData resets
' everything to a blank New object with ID -1; the constructor, failed loads and successful
' deletes all use it. MakeToStoreInItem reads a stored row and writes its values out as a new
' MyStoreInItem row under a given main ID.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Public Class MyStoreInPreItem

    ''' <summary>
    ''' Status life cycle: New until a successful insert, Normal after a load or save, Changed after
    ''' any setter receives a different value, and Deleted only between a successful delete and the
    ''' ClearData that follows it, which turns it back to New.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Only appended to or overwritten, never cleared in this class, so text from earlier failures
    ''' stays in ErrorMessage until a fixed message replaces it.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 means no stored row. A successful LoadFromDB or insert sets it, and LoadFromDB,
    ''' CopyFromDB and Delete use it as their default key.
    ''' </summary>
    Private lMyInPreItemID As Integer
    Private lMyInPreMainID As Integer
    Private lPreItQuantity As Integer
    Private strPreItCargoNo As String
    Private strPreItCargoName As String
    Private strPreItCargoModel As String
    Private strPreItDesc As String
    Private lPreItInQty As Integer
    Private strPreItNote As String
    Private cPreItUnitPrice As Decimal
    Private cPreItAmountPrice As Decimal
    Private lPreStoreStatus As Integer

    ''' <summary>
    ''' Starts as a blank New object, so a first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the service reports no connection, it returns False and stores nothing, so any earlier
    ''' G_objService stays in use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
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
            ' Assigns directly without ChangeObjStatus, so a caller can force any status, for
            ' example Changed to make SaveToDB issue an update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = Me.strErrorMsg
        End Get
    End Property

    Public Property MyInPreItemID() As Integer
        Get
            MyInPreItemID = lMyInPreItemID
        End Get

        Set(ByVal Value As Integer)
            ' Unlike the data setters, this one does not mark the object Changed. Changing the key
            ' alone is therefore never saved; it only selects the row that the next load, update
            ' or delete targets.
            lMyInPreItemID = Value
        End Set
    End Property

    Public Property MyInPreMainID() As Integer
        Get
            MyInPreMainID = lMyInPreMainID
        End Get

        Set(ByVal Value As Integer)
            ' Every data setter follows this pattern. Assigning an equal value does nothing, so a
            ' loaded object stays Normal and SaveToDB skips the database. In VB, a Nothing string
            ' compares equal to an empty one, so that swap also counts as no change.
            If lMyInPreMainID <> Value Then
                lMyInPreMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItQuantity() As Integer
        Get
            PreItQuantity = lPreItQuantity
        End Get

        Set(ByVal Value As Integer)
            If lPreItQuantity <> Value Then
                lPreItQuantity = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItCargoNo() As String
        Get
            PreItCargoNo = strPreItCargoNo
        End Get

        Set(ByVal Value As String)
            If strPreItCargoNo <> Value Then
                strPreItCargoNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItCargoName() As String
        Get
            PreItCargoName = strPreItCargoName
        End Get

        Set(ByVal Value As String)
            If strPreItCargoName <> Value Then
                strPreItCargoName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItCargoModel() As String
        Get
            PreItCargoModel = strPreItCargoModel
        End Get

        Set(ByVal Value As String)
            If strPreItCargoModel <> Value Then
                strPreItCargoModel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItDesc() As String
        Get
            PreItDesc = strPreItDesc
        End Get

        Set(ByVal Value As String)
            If strPreItDesc <> Value Then
                strPreItDesc = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItInQty() As Integer
        Get
            PreItInQty = lPreItInQty
        End Get

        Set(ByVal Value As Integer)
            If lPreItInQty <> Value Then
                lPreItInQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItNote() As String
        Get
            PreItNote = strPreItNote
        End Get

        Set(ByVal Value As String)
            If strPreItNote <> Value Then
                strPreItNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItUnitPrice() As Decimal
        Get
            PreItUnitPrice = cPreItUnitPrice
        End Get

        Set(ByVal Value As Decimal)
            If cPreItUnitPrice <> Value Then
                cPreItUnitPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItAmountPrice() As Decimal
        Get
            PreItAmountPrice = cPreItAmountPrice
        End Get

        Set(ByVal Value As Decimal)
            If cPreItAmountPrice <> Value Then
                cPreItAmountPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreStoreStatus() As Integer
        Get
            PreStoreStatus = lPreStoreStatus
        End Get

        Set(ByVal Value As Integer)
            If lPreStoreStatus <> Value Then
                lPreStoreStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when a row with the key exists. On a missing row, a lost connection or an
    ''' error it clears all fields, so any unsaved edits in this object are lost.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo ErrorHandler

        Dim bTemp As Boolean

        ' The -1 default means reload the current row; when both are -1, as on a new object, there
        ' is nothing to load.
        If lKey < 0 Then lKey = lMyInPreItemID
        If lKey < 0 Then
            Call ClearData()

            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is taken here rather than in LoadDataFromDB, so it changes only after
                ' the read succeeded.
                lMyInPreItemID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' The loaded fields were written directly, bypassing the setters, so the status must be
        ' set to Normal explicitly.
        lObjStatus = SysObjStatusConstants.SysObjStatusNormal
        Exit Function

ErrorHandler:

        Call ClearData()

        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()

        LoadFromDB = False

    End Function

    ''' <summary>
    ''' Turns this object into an unsaved copy of a stored row: the data stays, the ID becomes -1
    ''' and the status New, so the next SaveToDB inserts a new row. With no key and no current ID it
    ''' returns False and leaves the object untouched.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lMyInPreItemID
        If lKey < 0 Then Exit Function

        ' The same key is already loaded and unchanged, so there is no reload and marking it New
        ' is enough once its key is dropped.
        If lKey = lMyInPreItemID And lObjStatus = SysObjStatusConstants.SysObjStatusNormal Then
            lMyInPreItemID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            ' When this fails, LoadFromDB has already cleared the object.
            If LoadFromDB(lKey) Then
                lMyInPreItemID = -1
                lObjStatus = SysObjStatusConstants.SysObjStatusNew

                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Chooses the statement by status. New inserts and takes the new ID, Changed updates the row
    ''' with the current ID, Normal returns True with no database call, and any other status, such
    ''' as Deleted, fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler

        Dim Re As Boolean
        Dim SQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew

                    SQL = GetInsertSQL()

                    ' The insert returns the key the database assigned. A value of 0 or below
                    ' counts as failure and leaves the object New, so a retry inserts again.
                    lMyInPreItemID = G_objService.DB_GetInsertID(SQL, False)

                    If lMyInPreItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysObjStatusConstants.SysObjStatusChanged

                    SQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(SQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysObjStatusConstants.SysObjStatusNormal
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Exit Function

ErrorHandler:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by the given key or, by default, by the current ID. On success it clears this object
    ''' even when the key named a different row; on failure the data stays.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        Dim bTemp As Boolean
        Dim strSql As String

        If lKey < 0 Then lKey = lMyInPreItemID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bTemp = False

        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so CStr gives plain digits; for example, 40 produces Delete
            ' From MyStoreInPreItem Where MyInPreItemID= 40.
            strSql = "Delete From MyStoreInPreItem Where MyInPreItemID= " & CStr(lKey)

            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatusDeleted
                bTemp = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If

            bTemp = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' ClearData sets the status back to New, so callers never see the Deleted status set just
        ' above after a successful delete.
        Call ClearData()

        Delete = bTemp

        Exit Function

ErrorHandler:

        strErrorMsg = Me.strErrorMsg & ErrorToString()
        Delete = False
    End Function


    ''' <summary>
    ''' Reads one row by key into the fields and returns False, without adding a message, when no
    ''' row matches. The ID and the status are left for LoadFromDB to set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandler

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "Select * From MyStoreInPreItem Where MyInPreItemID = " & lKey

        rs = G_objService.DB_ExecSelectSQL(SQL, False)

        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' Each raw field value passes through SB_MyVal or SB_MyTrim before conversion. A column
        ' name that is absent from the result raises an error, which the handler turns into a
        ' False return.
        lMyInPreMainID = CInt(G_objService.SB_MyVal(rs.Fields("MyInPreMainID").Value))
        lPreItQuantity = CInt(G_objService.SB_MyVal(rs.Fields("PreItQuantity").Value))
        strPreItCargoNo = G_objService.SB_MyTrim(rs.Fields("PreItCargoNo").Value)
        strPreItCargoName = G_objService.SB_MyTrim(rs.Fields("PreItCargoName").Value)
        strPreItCargoModel = G_objService.SB_MyTrim(rs.Fields("PreItCargoModel").Value)
        strPreItDesc = G_objService.SB_MyTrim(rs.Fields("PreItDesc").Value)
        lPreItInQty = CInt(G_objService.SB_MyVal(rs.Fields("PreItInQty").Value))
        strPreItNote = G_objService.SB_MyTrim(rs.Fields("PreItNote").Value)
        cPreItUnitPrice = CDec(G_objService.SB_MyVal(rs.Fields("PreItUnitPrice").Value))
        cPreItAmountPrice = CDec(G_objService.SB_MyVal(rs.Fields("PreItAmountPrice").Value))
        lPreStoreStatus = CInt(G_objService.SB_MyVal(rs.Fields("PreStoreStatus").Value))

        rs.Close()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' rs may be unset or already closed, depending on where the error arose, so it is closed
        ' only when it is still open.
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()

    End Function

    ''' <summary>
    ''' Builds the update from every field, not only the changed ones. Text goes through
    ''' SB_FormatSQLString inside single quotes, and numbers are concatenated as they are. For
    ''' example, main ID 12, quantity 3 and ID 40 give Update MyStoreInPreItem Set
    ''' MyInPreMainID=12,PreItQuantity=3,... Where MyInPreItemID=40.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strOut As String

        strOut = "Update MyStoreInPreItem Set "
        strOut = strOut & "MyInPreMainID=" & lMyInPreMainID & ","
        strOut = strOut & "PreItQuantity=" & lPreItQuantity & ","
        strOut = strOut & "PreItCargoNo='" & G_objService.SB_FormatSQLString(strPreItCargoNo) & "',"
        strOut = strOut & "PreItCargoName='" & G_objService.SB_FormatSQLString(strPreItCargoName) & "',"
        strOut = strOut & "PreItCargoModel='" & G_objService.SB_FormatSQLString(strPreItCargoModel) & "',"
        strOut = strOut & "PreItDesc='" & G_objService.SB_FormatSQLString(strPreItDesc) & "',"
        strOut = strOut & "PreItInQty=" & lPreItInQty & ","
        strOut = strOut & "PreItNote='" & G_objService.SB_FormatSQLString(strPreItNote) & "',"
        strOut = strOut & "PreItUnitPrice=" & cPreItUnitPrice & ","
        strOut = strOut & "PreItAmountPrice=" & cPreItAmountPrice & ","
        strOut = strOut & "PreStoreStatus=" & lPreStoreStatus & ""
        strOut = strOut & " Where MyInPreItemID=" & lMyInPreItemID

        GetUpdateSQL = strOut

    End Function

    ''' <summary>
    ''' MyInPreItemID is left out because the database assigns it and DB_GetInsertID returns it. The
    ''' column list and the value list must stay in the same order, with eleven entries each.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strOut As String

        strOut = "Insert Into MyStoreInPreItem ("
        strOut = strOut & "MyInPreMainID,"
        strOut = strOut & "PreItQuantity,"
        strOut = strOut & "PreItCargoNo,"
        strOut = strOut & "PreItCargoName,"
        strOut = strOut & "PreItCargoModel,"
        strOut = strOut & "PreItDesc,"
        strOut = strOut & "PreItInQty,"
        strOut = strOut & "PreItNote,"
        strOut = strOut & "PreItUnitPrice,"
        strOut = strOut & "PreItAmountPrice,"
        strOut = strOut & "PreStoreStatus"
        strOut = strOut & ") Values("
        strOut = strOut & lMyInPreMainID & ","
        strOut = strOut & lPreItQuantity & ","
        strOut = strOut & "'" & G_objService.SB_FormatSQLString(strPreItCargoNo) & "'" & ","
        strOut = strOut & "'" & G_objService.SB_FormatSQLString(strPreItCargoName) & "'" & ","
        strOut = strOut & "'" & G_objService.SB_FormatSQLString(strPreItCargoModel) & "'" & ","
        strOut = strOut & "'" & G_objService.SB_FormatSQLString(strPreItDesc) & "'" & ","
        strOut = strOut & lPreItInQty & ","
        strOut = strOut & "'" & G_objService.SB_FormatSQLString(strPreItNote) & "'" & ","
        strOut = strOut & cPreItUnitPrice & ","
        strOut = strOut & cPreItAmountPrice & ","
        strOut = strOut & lPreStoreStatus & ""
        strOut = strOut & ")"

        GetInsertSQL = strOut

    End Function

    ''' <summary>
    ''' Resets to a blank New object: both IDs become -1, numbers 0 and text empty. It is public, so
    ''' callers can also use it to start a fresh row.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatusNew

        lMyInPreItemID = -1
        lMyInPreMainID = -1
        lPreItQuantity = 0
        strPreItCargoNo = ""
        strPreItCargoName = ""
        strPreItCargoModel = ""
        strPreItDesc = ""
        lPreItInQty = 0
        strPreItNote = ""
        cPreItUnitPrice = 0
        cPreItAmountPrice = 0
        lPreStoreStatus = 0
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Normal moves to Changed. A New object stays New, so its first save is still an insert,
    ''' and Changed or Deleted stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew

            Case SysObjStatusConstants.SysObjStatusChanged

            Case SysObjStatusConstants.SysObjStatusNormal
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged

            Case SysObjStatusConstants.SysObjStatusDeleted

        End Select
    End Sub

    ''' <summary>
    ''' Loads the pre item lItemID into this object, then saves its values as a new MyStoreInItem
    ''' under lStoreInMainID and returns the result of that save. This object's own row is not
    ''' updated afterwards.
    ''' </summary>
    Public Function MakeToStoreInItem(ByVal lItemID As Integer, ByVal lStoreInMainID As Integer) As Boolean

        Dim objMyStoreInItem As MyStoreInItem

        If Me.LoadFromDB(lItemID) = False Then
            ' Replaces whatever LoadFromDB appended with a fixed message; the failed load has
            ' already cleared this object.
            strErrorMsg = "装载lItemID错误!"
            Exit Function
        End If

        objMyStoreInItem = New MyStoreInItem()
        ' Hands over the same service object, so the new item saves through the same G_objService.
        objMyStoreInItem.SetService(G_objService)

        '从MyStoreInPremainID表中过段复制到业务表中!

        objMyStoreInItem.MyInMainID = lStoreInMainID '''单据号ID(业务表号)
        ' PreItQuantity, PreStoreStatus and MyInPreMainID are not carried over; the new item
        ' belongs to lStoreInMainID instead.
        objMyStoreInItem.ItInQty = lPreItInQty '''入库数量
        objMyStoreInItem.ItCargoNo = strPreItCargoNo '''入库货物编号,入库时可更新,主要是硬件管理中,编号有可能不同,但可与单据的ID相对应,所以不需要检查编号变更问题
        objMyStoreInItem.ItCargoName = strPreItCargoName '''货物名称
        objMyStoreInItem.ItCargoModel = strPreItCargoModel '''货物型号
        objMyStoreInItem.ItDesc = strPreItDesc '''入库货物说明
        objMyStoreInItem.ItNote = strPreItNote '''入库货物备注
        objMyStoreInItem.ItUnitPrice = cPreItUnitPrice '''单价
        objMyStoreInItem.ItAmountPrice = cPreItAmountPrice '''总金额

        ' Only the Boolean result comes back. The new item's error message is not copied into this
        ' object.
        MakeToStoreInItem = objMyStoreInItem.SaveToDB

    End Function


End Class
