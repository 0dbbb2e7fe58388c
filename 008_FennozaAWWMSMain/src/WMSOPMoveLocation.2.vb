' Keeps one row of the WMSOPMoveLocation table in memory, keyed by MoveLocationID, and reads,
' inserts, updates and deletes it through G_objService. SetService must succeed before any
' database call, because LoadFromDB, SaveToDB, Delete and LoadDataFromDB all go through that
' service. Property setters move a loaded, unchanged object from Clean to Edit through
' ChangeObjStatus, and SaveToDB uses that status to choose between insert, update or nothing.
' LoadFromDB fills the fields through LoadDataFromDB and marks the object Clean. Failures return
' False and add text to strErrorMsg, which ErrorMessage exposes.
Imports CalvoBex

Public Class WMSOPMoveLocation
    Inherits CalvoBex.SysBaseCargo

    '系统或者基础设置常量
    Private lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.soscNew
    ''' <summary>
    ''' Failure paths either set this or append to it, and no success path resets it, so
    ''' ErrorMessage can still show text from an earlier failed call.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' A value of -1 means no database row. A successful insert in SaveToDB or a successful
    ''' LoadFromDB sets it, and ClearData resets it.
    ''' </summary>
    Private lMoveLocationID As Integer
    Private lPalletID As Integer
    Private strLocationFromNo As String
    Private strLocationToNo As String
    Private dtMoveDate As Date
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String

    Private strMoveCode As String
    Private strWareHouseNo As String
    Private cMovePcsQty As Decimal


    ''' <summary>
    ''' SetDefaultNew runs ClearData, so a new object starts in New status with ID -1, PalletID -1
    ''' and 1900-01-01 dates.
    ''' </summary>
    Sub New()
        MyBase.New()
        '函数存取初值,后修改 SetDefaultNew()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection. Otherwise it returns False and
    ''' leaves any service that was already set in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''以下为接口属性
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        '系统状态 CalvoBex.SysConst.SysObjStatusConstants
        'soscNew     = 0 新建
        'soscEdit    = 2 已加载正在编辑
        'soscClean   = 1 已加载未编辑
        'soscMulti   = 3 多选
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Setting the status directly changes no data. For example, setting it to Edit makes
            ' the next SaveToDB issue an update even when no field changed.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing only the key
    ''' never makes a Clean object save. LoadFromDB, CopyFromDB and Delete use this key when they
    ''' are called without one.
    ''' </summary>
    Public Property MoveLocationID() As Integer
        Get
            Return lMoveLocationID
        End Get
        Set(ByVal Value As Integer)
            lMoveLocationID = Value
        End Set
    End Property
    Public Property PalletID() As Integer
        Get
            Return lPalletID
        End Get
        Set(ByVal Value As Integer)
            ' Each setter marks a change only when the value really differs. Assigning the same
            ' value leaves a Clean object Clean, and SaveToDB then writes nothing.
            If lPalletID <> Value Then
                lPalletID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocationFromNo() As String
        Get
            Return strLocationFromNo
        End Get
        Set(ByVal Value As String)
            If strLocationFromNo <> Value Then
                strLocationFromNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocationToNo() As String
        Get
            Return strLocationToNo
        End Get
        Set(ByVal Value As String)
            If strLocationToNo <> Value Then
                strLocationToNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MoveDate() As Date
        Get
            Return dtMoveDate
        End Get
        Set(ByVal Value As Date)
            If dtMoveDate <> Value Then
                dtMoveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MoveCode() As String
        Get
            Return strMoveCode
        End Get
        Set(ByVal Value As String)
            If strMoveCode <> Value Then
                strMoveCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MovePcsQty() As Decimal
        Get
            Return cMovePcsQty
        End Get
        Set(ByVal Value As Decimal)
            If cMovePcsQty <> Value Then
                cMovePcsQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''以下为接口函数
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean '加载数据
        ' Any runtime error inside jumps to Load_DB_Error, which wipes the fields, so the object
        ' is never left half loaded.
        On Error GoTo Load_DB_Error
        Dim blnSuccess As Boolean

        ' Example: called with no argument on an object holding ID 15, it loads row 15. On a new
        ' object the ID is -1, so it returns False at the next check without setting a message.
        If lKey < 0 Then
            lKey = lMoveLocationID
        End If
        If lKey < 0 Then Return False

        blnSuccess = False
        If G_objService.DB_IsConnect() Then
            ' A missing row makes LoadDataFromDB return False, and that path also clears the data.
            If Not LoadDataFromDB(lKey) Then
                GoTo Load_DB_Error
            End If
            ' The ID is stored only after the fields are filled, so a failed load does not leave
            ' the new key attached to old data.
            lMoveLocationID = lKey
            blnSuccess = True
        Else
            strErrorMsg = "没有数据库联结!" '没有数据库联结!
            GoTo Load_DB_Error
        End If
        ' Clean is set only on the success path, so edits made after the load register as changes.
        lObjStatus = SysConst.SysObjStatusConstants.soscClean
        Return blnSuccess

Load_DB_Error:
        ' ClearData also resets the status to New and the ID to -1, so after a failed load the
        ' object looks like a blank new record.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns an existing row into an unsaved duplicate, so the next SaveToDB inserts it as a new
    ''' row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lMoveLocationID
        End If

        If lKey < 0 Then
            Return False
        End If
        ' When this record is already loaded and unedited, the current fields are reused without
        ' reading the database again. The ID goes to -1 and the status to New, so the copy is not
        ' tied to the source row and the insert in SaveToDB sets the new ID.
        If lKey = lMoveLocationID And lObjStatus = SysConst.SysObjStatusConstants.soscClean Then
            lMoveLocationID = -1
            lObjStatus = SysConst.SysObjStatusConstants.soscNew
            Return True
        End If

        ' For any other key, or for an edited object, the row is read again. If that read fails,
        ' the data is cleared and False is returned.
        If Not LoadFromDB(lKey) Then
            Return False
        End If

        ' MoveCode is kept from the source row. Because SetFlowNo generates a code only when
        ' MoveCode is empty, the inserted copy carries the source's MoveCode unless the caller
        ' clears it first.
        lMoveLocationID = -1
        lObjStatus = SysConst.SysObjStatusConstants.soscNew
        Return True

    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo Save_DB_Error

        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.soscNew
                    ' 单号生成
                    SetFlowNo()
                    strSQL = GetInsertSQL()
                    ' The returned key replaces the ID. Only a value above zero counts as success.
                    lMoveLocationID = G_objService.DB_GetInsertID(strSQL, False) '得到单号
                    If lMoveLocationID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.soscClean
                        ' Assigning the function result lets execution run on to Exit Function,
                        ' which skips the error label.
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo Save_DB_Error
                    End If

                Case SysConst.SysObjStatusConstants.soscEdit
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.soscClean
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo Save_DB_Error
                    End If
                ' Nothing has changed since the load or the last save, so the call succeeds
                ' without touching the database.
                Case SysConst.SysObjStatusConstants.soscClean
                    Return True
                ' Multi or an unknown status cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!" '当前对象状态错误!
                    GoTo Save_DB_Error
            End Select
        Else
            strErrorMsg = "没有数据库联结!" '没有数据库联结!
            GoTo Save_DB_Error
        End If

        Exit Function
Save_DB_Error:
        ' Unlike LoadFromDB, a failed save keeps the field values and the status, so the caller
        ' can correct the data and call SaveToDB again.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo Delete_DB_Error

        Dim blnSuccess As Boolean

        ' Example: Delete(20) removes row 20 even if this object holds row 15. The object is still
        ' cleared afterwards.
        If lKey < 0 Then
            lKey = lMoveLocationID
        End If
        ' This is the only early exit that sets a message without appending ErrorToString.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        blnSuccess = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            strSQL = "Delete From WMSOPMoveLocation Where MoveLocationID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below also sets New, so after a delete the object is a blank new
                ' record and the next SaveToDB would insert.
                lObjStatus = SysConst.SysObjStatusConstants.soscNew
                blnSuccess = True
                blnSuccess = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_DB_Error
            End If
        Else
            strErrorMsg = "没有数据库联结!" '没有数据库联结!
            GoTo Delete_DB_Error
        End If
        ClearData()
        Delete = blnSuccess
        Exit Function
Delete_DB_Error:
        ' When the delete fails, the fields and the status stay as they were.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''以下为内部函数
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills every field except MoveLocationID. LoadFromDB sets that ID after this returns
        ' True.
        On Error GoTo LoadData_Error

        Dim objData As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From WMSOPMoveLocation Where MoveLocationID = " & CStr(lKey)
        objData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' End of file on the first read means no row has that key. The function returns False and
        ' closes the recordset, but records no message.
        If objData.EOF Then
            LoadDataFromDB = False
            objData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' The SB_MyVal, SB_MyTrim and DB_MyDate service helpers convert each raw field value. The
        ' column names here must match the table and the update and insert builders.
        lPalletID = G_objService.SB_MyVal(objData.Fields("PalletID").Value)
        strLocationFromNo = G_objService.SB_MyTrim(objData.Fields("LocationFromNo").Value)
        strLocationToNo = G_objService.SB_MyTrim(objData.Fields("LocationToNo").Value)
        dtMoveDate = G_objService.DB_MyDate(objData.Fields("MoveDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objData.Fields("MakingDate").Value)
        lOverFlag = G_objService.SB_MyVal(objData.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(objData.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(objData.Fields("OverPersonNo").Value)
        strMoveCode = G_objService.SB_MyTrim(objData.Fields("MoveCode").Value)
        strWareHouseNo = G_objService.SB_MyTrim(objData.Fields("WareHouseNo").Value)
        cMovePcsQty = G_objService.SB_MyVal(objData.Fields("MovePcsQty").Value)
        objData.Close()
        Exit Function

LoadData_Error:

        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it was opened before the error, so it is not left open
        ' after a failure.
        If Not objData Is Nothing AndAlso objData.State = ADODB.ObjectStateEnum.adStateOpen Then
            objData.Close()
        End If
        LoadDataFromDB = False

    End Function

    ''' <summary>
    ''' Writes the values straight into the statement text. Strings go through SB_FormatSQLString
    ''' and quotes, dates use yyyy-MM-dd HH:mm:ss, and numbers use CStr. Example: PalletID 12 and
    ''' MovePcsQty 3.5 give "PalletID=12,...MovePcsQty=3.5 Where MoveLocationID=15".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSOPMoveLocation Set "
        strSQL = strSQL & "PalletID=" & CStr(lPalletID) & ","
        strSQL = strSQL & "LocationFromNo='" & G_objService.SB_FormatSQLString(strLocationFromNo) & "',"
        strSQL = strSQL & "LocationToNo='" & G_objService.SB_FormatSQLString(strLocationToNo) & "',"
        strSQL = strSQL & "MoveDate='" & Format(dtMoveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverFlag=" & CStr(lOverFlag) & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "MoveCode='" & G_objService.SB_FormatSQLString(strMoveCode) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "MovePcsQty=" & CStr(cMovePcsQty) & ""
        ' The row is chosen by the current ID, so an update only reaches the loaded row while
        ' lMoveLocationID still holds its key.
        strSQL = strSQL & " Where MoveLocationID=" & CStr(lMoveLocationID)

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' MoveLocationID is left out of the column list, and SaveToDB reads the new key back through
    ''' DB_GetInsertID. The twelve columns and twelve values must stay in the same order.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSOPMoveLocation ("
        strSQL = strSQL & "PalletID,"
        strSQL = strSQL & "LocationFromNo,"
        strSQL = strSQL & "LocationToNo,"
        strSQL = strSQL & "MoveDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "MoveCode,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "MovePcsQty"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lPalletID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationFromNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationToNo) & "',"
        strSQL = strSQL & "'" & Format(dtMoveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(lOverFlag) & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMoveCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & CStr(cMovePcsQty) & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its blank default and the status to New. The bCopy argument has no
    ''' effect in this body.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.soscNew
        lMoveLocationID = -1
        lPalletID = -1
        strLocationFromNo = ""
        strLocationToNo = ""
        ' The string literal is converted to a Date. The same 1900-01-01 default is written to the
        ' database if the date is never set before an insert.
        dtMoveDate = "1900-01-01"
        strMakingPersonNo = ""
        dtMakingDate = "1900-01-01"
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        strMoveCode = ""
        strWareHouseNo = ""
        cMovePcsQty = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Clean becomes Edit. A New object stays New, so edits made before its first save still
    ''' lead to an insert, and Edit and Multi are left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '内部函数，改变状态!
        'soscNew   = 0 新建
        'soscEdit  = 2 已加载正在编辑
        'soscClean = 1 已加载未编辑
        'soscMulti = 3 多选
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.soscNew
            Case SysConst.SysObjStatusConstants.soscEdit
            Case SysConst.SysObjStatusConstants.soscClean
                lObjStatus = SysConst.SysObjStatusConstants.soscEdit
            Case SysConst.SysObjStatusConstants.soscMulti
        End Select
    End Sub

    Private Sub SetFlowNo()
        ' A code that is already set, for example one kept by CopyFromDB, is never replaced.
        If strMoveCode = "" Then
            Dim strTemp As String
            strTemp = G_objService.FL_GenerateFlowNo(1007, "") '得到序列号
            ' If the generator returns an empty string, MoveCode stays empty and the insert still
            ' runs with an empty code.
            If strTemp <> "" Then
                strMoveCode = strTemp
            End If
        End If
    End Sub
End Class
