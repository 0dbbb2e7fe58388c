Imports Fennoza.CalvoBex
Imports Fennoza.CalvoBex.SysConst
#Region " 数据库ADO对象类 "

''' <summary>
''' Holds one row of the WMSOPMoveLocation table in private fields and moves through a status cycle:
''' ClearData leaves it NONE, a successful LoadFromDB or SaveToDB leaves it UNCHANGED, a property
''' setter turns UNCHANGED into CHANGED, and NEW is reached only through CopyFromDB or the ObjStatus
''' setter.
''' </summary>
Public Class WMSOPMoveLocation
    Inherits SysBaseCargo
    ''' <summary>
    ''' SaveToDB inserts only when this is NEW and updates only when it is CHANGED, so every path
    ''' that writes this field decides what the next save does.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.OBJ_STATUS_NONE
    ''' <summary>
    ''' Failures append to this text rather than replacing it, so ErrorMessage can hold messages
    ''' from several failed calls one after another.
    ''' </summary>
    Private strErrorMsg As String = ""
    ''' <summary>
    ''' Uses -1 as the "no row" value; it is replaced by the key returned from DB_GetInsertID after
    ''' an insert, or by the key given to a successful LoadFromDB.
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
    ''' After construction the status is NONE, so SaveToDB rejects a fresh object until the caller
    ''' sets ObjStatus to NEW.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' 设置本对象的数据库联结对象
    ''' </summary>
    ''' <param name="objSvc">数据库连接对象</param>
    ''' <returns>如果连接成功，返回TRUE，否则，返回FALSE</returns>
    ''' <remarks></remarks>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' On failure G_objService keeps whatever it held before, and every database method here
        ' calls through it, so it must be set before any load, save or delete.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 当前对象的状态
    ''' 0=新增状态，1=未有任何变动的状态，2=有更改过的属性，等待保存状态，3=按照更新的属性窒列保存完成，等待更新数据库
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigns directly without ChangeObjStatus; this is the only way shown for a caller to
            ' mark a fresh object NEW for insertion.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' 返回错误信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property MoveLocationID() As Integer
        Get
            Return lMoveLocationID
        End Get
        Set(ByVal Value As Integer)
                ' Unlike the other setters this never marks the object CHANGED, yet it decides
                ' which row GetUpdateSQL, Delete and a no-argument LoadFromDB act on.
                lMoveLocationID = Value
        End Set
    End Property

    Public Property PalletID() As Integer
        Get
            Return lPalletID
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter follows this pattern: writing the value already held leaves the
            ' status alone, and only a real change calls ChangeObjStatus.
            If lPalletID <> Value Then
                lPalletID = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationFromNo() As String
        Get
            Return strLocationFromNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so swapping one
            ' for the other does not count as a change.
            If strLocationFromNo <> Value Then
                strLocationFromNo = Value
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' 加载对象数据，当对象的状态是0时，只限于在集合对象中使用
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = (-1)) As Boolean
        On Error GoTo L1
        ' The default -1 means "reload the current row"; if the object holds no key either, the
        ' function returns False without setting a message or clearing data.
        If lKey < 0 Then
            lKey = lMoveLocationID
        End If
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        ' LoadDataFromDB fills the fields first; the key and the UNCHANGED status are set only
        ' after it reports that a row was found.
        If (G_objService.DB_IsConnect()) Then
            If (LoadDataFromDB(lKey)) Then
                lMoveLocationID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Marking UNCHANGED here is what lets later setters flip the object to CHANGED for an
        ' update.
        lObjStatus = SysObjStatusConstants.OBJ_STATUS_UNCHANGED
        Return LoadFromDB
' Any failure, including a missing row, clears every field and returns the status to NONE, so a
' failed load also discards the values held before it.
L1:
        Call Me.ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 拷贝生成相同编号的另一个对象
    ''' </summary>
    ''' <param name="lKey">主键值，如果为Null,则自动拷贝本身</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = (-1)) As Boolean
        ' Like LoadFromDB, a negative argument falls back to the current key, and no key at all
        ' returns False.
        If lKey < 0 Then
            lKey = lMoveLocationID
        End If
        If lKey < 0 Then Return False

        ' Copying the row already held, with no edits, needs no database read: the in-memory
        ' values are reused, the key is reset to -1, and the next SaveToDB inserts them and takes a
        ' new ID.
        If lKey = lMoveLocationID And lObjStatus = SysObjStatusConstants.OBJ_STATUS_UNCHANGED Then
            lMoveLocationID = -1
            lObjStatus = SysObjStatusConstants.OBJ_STATUS_NEW
            Return True
        End If

        ' Otherwise the source row is loaded and the key reset to -1. Example: CopyFromDB(25) on
        ' an object holding row 12 loads row 25, sets ID -1 and NEW, and the next save inserts a
        ' duplicate of row 25. MoveCode is copied too, and SetFlowNo keeps a non-empty code.
        If LoadFromDB(lKey) Then
            lMoveLocationID = -1
            lObjStatus = SysObjStatusConstants.OBJ_STATUS_NEW
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 保存本对象到数据库对象
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSql As String
        If (G_objService.DB_IsConnect()) Then
            ' 如果连接成功;如果有添加编号的要求，则另一处事情
            Select Case lObjStatus
                Case SysObjStatusConstants.OBJ_STATUS_NEW ' 新对象
                    ' Must run before GetInsertSQL so a generated MoveCode is written in the same
                    ' INSERT.
                    Call Me.SetFlowNo()
                    ' 已有数据库联结
                    strSql = GetInsertSQL()
                    ' A returned key above zero counts as success; zero or a negative value counts
                    ' as failure even if no runtime error was raised.
                    lMoveLocationID = G_objService.DB_GetInsertID(strSql, False)
                    If lMoveLocationID > 0 Then
                        lObjStatus = SysObjStatusConstants.OBJ_STATUS_UNCHANGED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.OBJ_STATUS_CHANGED
                    ' The UPDATE targets the row named by lMoveLocationID, so changing
                    ' MoveLocationID beforehand redirects the write.
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysObjStatusConstants.OBJ_STATUS_UNCHANGED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed, so success is reported without touching the database.
                Case SysObjStatusConstants.OBJ_STATUS_UNCHANGED
                    SaveToDB = True

                ' A cleared or fresh object (NONE) or a DELETED one ends here and is never
                ' written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
' Unlike LoadFromDB, a failed save keeps all field values and the status, so the caller can retry.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 已有内部主键删除数据库中的本数据表行
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Delete(Optional ByVal lKey As Integer = (-1)) As Boolean
        On Error GoTo L1
        Dim strSql As String
        ' Without an argument the current row is deleted; with no key at all the call fails with
        ' its own message and never reaches the database.
        If lKey < 0 Then lKey = lMoveLocationID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If (G_objService.DB_IsConnect()) Then
            ' 如果连接成功;如果有添加编号的要求，则另一处事情
            strSql = "Delete From WMSOPMoveLocation Where MoveLocationID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' After success ClearData also runs, resetting the key to -1 and the status to
                ' NONE, so this object cannot be saved again until it is given a new status.
                lObjStatus = SysObjStatusConstants.OBJ_STATUS_NONE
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
        Call Me.ClearData()     ' 清空属性数据
        Exit Function
' On failure the fields and the status stay as they were.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '装载数据库的数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim tADOrs As ADODB.Recordset
        Dim strSql As String
        ' The key is an Integer, so the concatenated WHERE clause holds only digits.
        strSql = "Select * From WMSOPMoveLocation Where MoveLocationID = " & lKey

        tADOrs = G_objService.DB_ExecSelectSQL(strSql, False)

        ' An empty result returns False with no message; LoadFromDB then clears the object.
        If (tADOrs.EOF) Then
            LoadDataFromDB = False
            tADOrs.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        ' The fields are written directly rather than through the property setters, so loading
        ' never calls ChangeObjStatus; the key itself is set by the caller.
        lPalletID = G_objService.SB_MyVal(tADOrs.Fields("PalletID").Value)
        strLocationFromNo = G_objService.SB_MyTrim(tADOrs.Fields("LocationFromNo").Value)
        strLocationToNo = G_objService.SB_MyTrim(tADOrs.Fields("LocationToNo").Value)
        dtMoveDate = G_objService.DB_MyDate(tADOrs.Fields("MoveDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(tADOrs.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(tADOrs.Fields("MakingDate").Value)
        lOverFlag = G_objService.SB_MyVal(tADOrs.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(tADOrs.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(tADOrs.Fields("OverPersonNo").Value)
        strMoveCode = G_objService.SB_MyTrim(tADOrs.Fields("MoveCode").Value)
        strWareHouseNo = G_objService.SB_MyTrim(tADOrs.Fields("WareHouseNo").Value)
        cMovePcsQty = G_objService.SB_MyVal(tADOrs.Fields("MovePcsQty").Value)
        tADOrs.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If tADOrs IsNot Nothing AndAlso tADOrs.State <> ADODB.ObjectStateEnum.adStateClosed Then tADOrs.Close()
        Return False
    End Function

    ''' <summary>
    ''' 获取已有属性的Update SQL语句，只适合于类内部使用
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetUpdateSQL() As String
        ' Sets every data column from its field, so a new column must be added here, in
        ' GetInsertSQL, in LoadDataFromDB and in ClearData together.
        Dim strSql As String = "Update WMSOPMoveLocation Set "
        strSql = strSql & "PalletID=" & lPalletID & ","
        strSql = strSql & "LocationFromNo='" & G_objService.SB_FormatSQLString(strLocationFromNo) & "',"
        strSql = strSql & "LocationToNo='" & G_objService.SB_FormatSQLString(strLocationToNo) & "',"
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form with a 24-hour clock;
        ' fields never set keep the 1900-01-01 default from ClearData and are written as that.
        strSql = strSql & "MoveDate='" & Format(dtMoveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "OverFlag=" & lOverFlag & ","
        strSql = strSql & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSql = strSql & "MoveCode='" & G_objService.SB_FormatSQLString(strMoveCode) & "',"
        strSql = strSql & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSql = strSql & "MovePcsQty=" & cMovePcsQty & ""
        ' The WHERE clause uses the current key, so an object whose ID is -1 matches no row.
        strSql = strSql & " Where MoveLocationID=" & lMoveLocationID
        Return strSql
    End Function
    ''' <summary>
    ''' 获取已有属性的Insert SQL语句，只适合于类内部使用
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetInsertSQL() As String
        ' MoveLocationID is left out of the column list; the database assigns it, and
        ' DB_GetInsertID hands it back to SaveToDB.
        Dim strSql As String = "Insert Into WMSOPMoveLocation ("
        strSql = strSql & "PalletID,"
        strSql = strSql & "LocationFromNo,"
        strSql = strSql & "LocationToNo,"
        strSql = strSql & "MoveDate,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "OverFlag,"
        strSql = strSql & "OverDate,"
        strSql = strSql & "OverPersonNo,"
        strSql = strSql & "MoveCode,"
        strSql = strSql & "WareHouseNo,"
        strSql = strSql & "MovePcsQty"
        ' The values must follow the same order as the column list above, one for each column.
        strSql = strSql & ") Values("
        strSql = strSql & lPalletID & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLocationFromNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLocationToNo) & "',"
        strSql = strSql & "'" & Format(dtMoveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & lOverFlag & ","
        strSql = strSql & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMoveCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSql = strSql & cMovePcsQty & ""
        strSql = strSql & ")"
        Return strSql
    End Function
    ''' <summary>
    ''' 清空所以属性的值，设置为默认值
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Also serves as the failure cleanup for LoadFromDB and the post-delete reset, so whatever
        ' it sets is what a failed load leaves behind.
        lObjStatus = SysObjStatusConstants.OBJ_STATUS_NONE
        ' The -1 key is the value that makes LoadFromDB, CopyFromDB and Delete called without an
        ' argument refuse to act.
        lMoveLocationID = -1
        lPalletID = -1
        strLocationFromNo = ""
        strLocationToNo = ""
        ' The string literal converts to a Date, giving a fixed placeholder for dates that were
        ' never set.
        dtMoveDate = "1900-01-01"
        strMakingPersonNo = ""
        dtMakingDate = "1900-01-01"
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        strMoveCode = ""
        strWareHouseNo = ""
        cMovePcsQty = System.Decimal.Zero
    End Sub
    ''' <summary>
    ''' 本类默认新建时的属性设置
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDefaultNew()
        Call Me.ClearData()
    End Sub
    ''' <summary>
    ''' Only UNCHANGED moves to CHANGED. NEW stays NEW so its edits go into the insert, and NONE
    ''' stays NONE, so editing a cleared object does not make it savable.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.OBJ_STATUS_NONE
            Case SysObjStatusConstants.OBJ_STATUS_CHANGED
            Case SysObjStatusConstants.OBJ_STATUS_UNCHANGED
                lObjStatus = SysObjStatusConstants.OBJ_STATUS_CHANGED
            Case SysObjStatusConstants.OBJ_STATUS_DELETED
        End Select
    End Sub

    Private Sub SetFlowNo()
        Dim strFlowID As String
        ' A code is generated only when MoveCode is empty, so a caller-set code and a copied code
        ' are both kept.
        If strMoveCode = "" Then
            ' Calls the service with the fixed argument 1007 and an empty string; an empty result
            ' leaves MoveCode empty, and the insert still goes ahead.
            strFlowID = G_objService.FL_GenerateFlowNo(1007, "")
            If strFlowID <> "" Then
                strMoveCode = strFlowID
            End If
        End If
    End Sub

End Class
#End Region
