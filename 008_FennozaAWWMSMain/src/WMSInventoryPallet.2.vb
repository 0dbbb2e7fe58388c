' Maps one row of the WMSInventoryPallet table to an object and reads or writes it through
' G_objService. LoadFromDB fetches a row by key through LoadDataFromDB and marks the object INIT.
' Any property setter that changes a value turns INIT into CHANGED through ChangeObjStatus.
' SaveToDB then picks INSERT for NONE, UPDATE for CHANGED, or nothing for INIT, and sets INIT
' again on success. Every database method goes through G_objService, which SetService sets only
' when the given server reports a connection. Failures are not thrown: they return False and add
' text to strErrorMsg, which callers read through ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysPublic

Public Class WMSInventoryPallet
    Inherits SysBaseCargo


    ''' <summary>
    ''' Drives SaveToDB. NONE means no row exists yet, INIT means the fields match the stored row,
    ''' and CHANGED means an update is due. Any other value, such as SAVE, makes SaveToDB fail with
    ''' a status error.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants = SysObjStatusConstants.NONE
    ''' <summary>
    ''' Error handlers append ErrorToString to whatever is already here, and no member of this class
    ''' empties it, so text from earlier failures stays in front of later ones.
    ''' </summary>
    Dim strErrorMsg As String = ""

    ''' <summary>
    ''' Primary key of the row. ClearData and CopyFromDB set it to -1, which LoadFromDB, CopyFromDB
    ''' and Delete read as no row.
    ''' </summary>
    Dim lInventoryPalletID As Integer
    Dim lInventoryID As Integer
    Dim lPalletID As Integer
    Dim strPalletBarCode As String
    Dim strLocationNo As String
    Dim lPalletRestQty As System.Decimal
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim lCheckFlag As Integer
    Dim strCheckPersonNo As String
    Dim dtCheckDate As Date
    Dim strPltRealLoctionNo As String
    Dim cPltRealQty As System.Decimal
    Dim lPltFromType As Integer
    Public Sub New()
        MyBase.New()
        ' Starts every new object in the ClearData state: ids -1, dates 1900-01-01 and status
        ' NONE, so the first SaveToDB inserts.
        SetDefaultNew()
    End Sub

    Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' When the server is not connected, the previous G_objService is kept and False is
        ' returned.
        If objSvc.DB_IsConnect() = True Then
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
            ' Lets a caller force the status directly, bypassing ChangeObjStatus. For example,
            ' setting INIT after edits makes SaveToDB return True without writing anything.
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

    Public Property InventoryPalletID() As Integer
        Get
            InventoryPalletID = lInventoryPalletID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one leaves the status alone. Changing the key on an
            ' INIT object therefore saves nothing, while on a CHANGED object the UPDATE targets
            ' the new key.
            lInventoryPalletID = Value
        End Set
    End Property

    Public Property InventoryID() As Integer
        Get
            InventoryID = lInventoryID
        End Get
        Set(ByVal Value As Integer)
            ' The inequality guard means assigning an unchanged value keeps an INIT object INIT,
            ' so no update is triggered.
            If lInventoryID <> Value Then
                lInventoryID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletID() As Integer
        Get
            PalletID = lPalletID
        End Get
        Set(ByVal Value As Integer)
            If lPalletID <> Value Then
                lPalletID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletBarCode() As String
        Get
            PalletBarCode = strPalletBarCode
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so swapping one
            ' for the other does not mark the object changed.
            If strPalletBarCode <> Value Then
                strPalletBarCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationNo() As String
        Get
            LocationNo = strLocationNo
        End Get
        Set(ByVal Value As String)
            If strLocationNo <> Value Then
                strLocationNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletRestQty() As System.Decimal
        Get
            PalletRestQty = lPalletRestQty
        End Get
        Set(ByVal Value As System.Decimal)
            If lPalletRestQty <> Value Then
                lPalletRestQty = Value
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

    Public Property PltRealLoctionNo() As String
        Get
            PltRealLoctionNo = strPltRealLoctionNo
        End Get
        Set(ByVal Value As String)
            If strPltRealLoctionNo <> Value Then
                strPltRealLoctionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PltRealQty() As System.Decimal
        Get
            PltRealQty = cPltRealQty
        End Get
        Set(ByVal Value As System.Decimal)
            If cPltRealQty <> Value Then
                cPltRealQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PltFromType() As Integer
        Get
            PltFromType = lPltFromType
        End Get
        Set(ByVal Value As Integer)
            If lPltFromType <> Value Then
                lPltFromType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative or omitted key falls back to the current id. If that is also negative, the
    ''' function returns False with no message. A missing row returns False and leaves the fields
    ''' and status as they were.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo MyErrorHandler
        If lKey < 0 Then lKey = lInventoryPalletID
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect() = True Then
            If LoadDataFromDB(lKey) = False Then Exit Function
            lInventoryPalletID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        ' Only reached after a successful load, because the missing-row and no-connection paths
        ' exit earlier.
        lObjStatus = SysObjStatusConstants.INIT
        Exit Function
MyErrorHandler:
        ' After an exception, the object is reset to an empty NONE object with id -1 rather than
        ' left half-filled.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Produces a detached copy: the row's values stay in the fields, but id becomes -1 and status
    ''' NONE, so the next SaveToDB inserts a new row. Example: an object loaded as id 42 and still
    ''' INIT, called with no argument, skips the query and just detaches. If it is CHANGED, the row
    ''' is reloaded first, which discards the edits.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lInventoryPalletID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf (lKey = lInventoryPalletID And lObjStatus = SysObjStatusConstants.INIT) Then
            lInventoryPalletID = -1
            lObjStatus = SysObjStatusConstants.NONE
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) = True Then
            lInventoryPalletID = -1
            lObjStatus = SysObjStatusConstants.NONE
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo MyErrorHandler
        If G_objService.DB_IsConnect() = True Then
            Dim strSql As String
            Select Case lObjStatus
                Case SysObjStatusConstants.NONE
                    strSql = GetInsertSQL()
                    ' The returned key becomes the object's id. A value of 0 or less counts as
                    ' failure, and that value is kept in the id.
                    lInventoryPalletID = G_objService.DB_GetInsertID(strSql, False)
                    If lInventoryPalletID > 0 Then
                        lObjStatus = SysObjStatusConstants.INIT
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo MyErrorHandler
                    End If
                Case SysObjStatusConstants.CHANGED
                    strSql = GetUpdateSQL()
                    ' The UPDATE targets the current lInventoryPalletID, so the object must hold
                    ' the key of the stored row.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                        lObjStatus = SysObjStatusConstants.INIT
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo MyErrorHandler
                    End If
                Case SysObjStatusConstants.INIT
                    ' Nothing has changed since the last load or save, so no statement is run.
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo MyErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo MyErrorHandler
        End If
        Exit Function
MyErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' A negative or omitted key falls back to the current id. If neither is usable, a message is
    ''' set and the function returns False.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo MyErrorHandler
        If lKey < 0 Then lKey = lInventoryPalletID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
            If G_objService.DB_IsConnect() = True Then
                Dim strSql As String
                strSql = "Delete From WMSInventoryPallet Where InventoryPalletID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                    ' Success resets this object through ClearData even when lKey names a
                    ' different row. For example, Delete(7) on an object holding id 42 also
                    ' empties this object.
                    lObjStatus = SysObjStatusConstants.NONE
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo MyErrorHandler
                End If
                Delete = True
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo MyErrorHandler
            End If
            Call ClearData()
            Exit Function
        End If
MyErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Copies every column of the row into the fields. When no row matches, it returns False
    ''' without changing any field or setting a message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo MyErrorHandler
        Dim rsTemp As ADODB.Recordset = Nothing
        Dim strsql As String

        strsql = "Select * From WMSInventoryPallet Where InventoryPalletID = " & lKey
        rsTemp = G_objService.DB_ExecSelectSQL(strsql, False)
        ' The recordset is closed on this early exit too, so the connection does not keep an open
        ' cursor.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        lInventoryPalletID = G_objService.SB_MyVal(rsTemp.Fields("InventoryPalletID").Value)
        lInventoryID = G_objService.SB_MyVal(rsTemp.Fields("InventoryID").Value)
        lPalletID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
        strPalletBarCode = G_objService.SB_MyTrim(rsTemp.Fields("PalletBarCode").Value)
        strLocationNo = G_objService.SB_MyTrim(rsTemp.Fields("LocationNo").Value)
        lPalletRestQty = G_objService.SB_MyVal(rsTemp.Fields("PalletRestQty").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        lCheckFlag = G_objService.SB_MyVal(rsTemp.Fields("CheckFlag").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("CheckPersonNo").Value)
        dtCheckDate = G_objService.DB_MyDate(rsTemp.Fields("CheckDate").Value)
        strPltRealLoctionNo = G_objService.SB_MyTrim(rsTemp.Fields("PltRealLoctionNo").Value)
        cPltRealQty = G_objService.SB_MyVal(rsTemp.Fields("PltRealQty").Value)
        lPltFromType = G_objService.SB_MyVal(rsTemp.Fields("PltFromType").Value)
        rsTemp.Close()

        Exit Function
MyErrorHandler:
        ' Closes the recordset only if it was opened, so a failure in the query itself does not
        ' raise again inside the handler.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Writes every column except the key, whether or not it changed. Strings are quoted after
    ''' SB_FormatSQLString, dates use the yyyy-MM-dd HH:mm:ss text form, and numbers are
    ''' concatenated as they are.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql As String
        strSql = "Update WMSInventoryPallet Set "
        strSql = strSql + "InventoryID=" & lInventoryID & ","
        strSql = strSql + "PalletID=" & lPalletID & ","
        strSql = strSql + "PalletBarCode='" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strSql = strSql + "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSql = strSql + "PalletRestQty=" & lPalletRestQty & ","
        strSql = strSql + "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql + "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql + "CheckFlag=" & lCheckFlag & ","
        strSql = strSql + "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSql = strSql + "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql + "PltRealLoctionNo='" & G_objService.SB_FormatSQLString(strPltRealLoctionNo) & "',"
        strSql = strSql + "PltRealQty=" & cPltRealQty & ","
        strSql = strSql & "PltFromType=" & lPltFromType & ""
        strSql = strSql & " Where InventoryPalletID=" & lInventoryPalletID
        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' The key column is left out, and DB_GetInsertID in SaveToDB returns it. The column list and
    ''' the value list must keep the same order. A new field must be added here, in GetUpdateSQL, in
    ''' LoadDataFromDB and in ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql As String
        strSql = "Insert Into WMSInventoryPallet ("
        strSql = strSql + "InventoryID,"
        strSql = strSql + "PalletID,"
        strSql = strSql + "PalletBarCode,"
        strSql = strSql + "LocationNo,"
        strSql = strSql + "PalletRestQty,"
        strSql = strSql + "MakingDate,"
        strSql = strSql + "MakingPersonNo,"
        strSql = strSql + "CheckFlag,"
        strSql = strSql + "CheckPersonNo,"
        strSql = strSql + "CheckDate,"
        strSql = strSql + "PltRealLoctionNo,"
        strSql = strSql + "PltRealQty,"
        strSql = strSql + "PltFromType"
        strSql = strSql & ") Values("
        strSql = strSql & lInventoryID & ","
        strSql = strSql & lPalletID & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSql = strSql & lPalletRestQty & ","
        ' An unset date keeps the ClearData default, so it is written as 1900-01-01 00:00:00.
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & lCheckFlag & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSql = strSql & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPltRealLoctionNo) & "',"
        strSql = strSql & cPltRealQty & ","
        strSql = strSql & lPltFromType & ""
        strSql = strSql & ")"
        GetInsertSQL = strSql
    End Function

    ''' <summary>
    ''' Restores the defaults the SQL builders write for unset fields and puts the object back in
    ''' NONE, so a later SaveToDB inserts rather than updates.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.NONE
        lInventoryPalletID = -1
        lInventoryID = -1
        lPalletID = -1
        strPalletBarCode = ""
        strLocationNo = ""
        lPalletRestQty = 0
        ' VB converts the string literal to a Date on assignment.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        lCheckFlag = 0
        strCheckPersonNo = ""
        dtCheckDate = "1900-01-01"
        strPltRealLoctionNo = ""
        cPltRealQty = 0
        lPltFromType = 0
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only INIT moves to CHANGED. A NONE object stays NONE, so edits before the first save still
    ''' produce an insert. CHANGED and SAVE are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.NONE
            Case SysObjStatusConstants.CHANGED
            Case SysObjStatusConstants.INIT
                lObjStatus = SysObjStatusConstants.CHANGED
            Case SysObjStatusConstants.SAVE
        End Select
    End Sub

End Class
