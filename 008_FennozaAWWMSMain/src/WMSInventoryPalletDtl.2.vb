' Holds one row of the WMSInventoryPalletDtl table in memory and moves it to and from the
' database. Property setters move a loaded object to the modified state, and SaveToDB picks an
' insert or an update from that state. LoadFromDB and Delete address rows by InventoryPalletDtlID,
' and an ID of -1 marks an object that has no row yet. All database work goes through
' G_objService, which SetService assigns only when its connection is open. CopyFromDB keeps the
' loaded values but resets the ID and state, so the next save inserts a new row.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

Public Class WMSInventoryPalletDtl
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: CREATE inserts, MODIFY updates, LOADED does nothing, and any other value is
    ''' reported as an error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text and only the constructor resets it, so text from earlier
    ''' failures can still be present after a later call.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Database key of the row; -1 means the object has not been saved or loaded, and the
    ''' key-taking methods fall back to it when called without an argument.
    ''' </summary>
    Private lInventoryPalletDtlID As Integer
    Private lInventoryID As Integer
    Private lInventoryPalletID As Integer
    Private lPalletDtlID As Integer
    Private lPalletDtlRestQty As Decimal
    Private strPalletDtlBarCode As String
    Private strPltDtlRealLoctionNo As String
    Private cPltDtlRealQty As Decimal
    Private lCheckFlag As Integer
    Private strCheckPerSonNo As String
    Private dtCheckDate As Date
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lPltDtlFromType As Integer
    Private strPltDtlError As String
    Private lPltDtlErrorType As Integer

    ''' <summary>
    ''' Starts in the CREATE state with all fields at their cleared values, so a first SaveToDB
    ''' inserts.
    ''' </summary>
    Public Sub New()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_CREATE
        strErrorMsg = ""

        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Returns False and leaves G_objService unchanged when the given service reports no open
    ''' connection.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter assigns the state directly without going through ChangeObjStatus, so a caller can
    ''' force CREATE to re-insert or MODIFY to update.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
           ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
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
    ''' Unlike the other data setters, this one does not mark the object modified, so changing only
    ''' the ID on a loaded object makes SaveToDB do nothing.
    ''' </summary>
    Public Property InventoryPalletDtlID() As Integer
        Get
            InventoryPalletDtlID = lInventoryPalletDtlID
        End Get
        Set(ByVal Value As Integer)
            lInventoryPalletDtlID = Value

        End Set
    End Property

    Public Property InventoryID() As Integer
        Get
            InventoryID = lInventoryID
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change counts; assigning the current value leaves the state as it is, so
            ' an unchanged loaded object is not written back.
            If lInventoryID <> Value Then
                lInventoryID = Value

                ChangeObjStatus()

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

                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property PalletDtlID() As Integer
        Get
            PalletDtlID = lPalletDtlID
        End Get
        Set(ByVal Value As Integer)
            If lPalletDtlID <> Value Then
                lPalletDtlID = Value

                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property PalletDtlRestQty() As Decimal
        Get
            PalletDtlRestQty = lPalletDtlRestQty
        End Get
        Set(ByVal Value As Decimal)
            If lPalletDtlRestQty <> Value Then
                lPalletDtlRestQty = Value

                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property PalletDtlBarCode() As String
        Get
            PalletDtlBarCode = strPalletDtlBarCode
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
            ' empty field is not a change.
            If strPalletDtlBarCode <> Value Then
                strPalletDtlBarCode = Value

                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property PltDtlRealLoctionNo() As String
        Get
            PltDtlRealLoctionNo = strPltDtlRealLoctionNo
        End Get
        Set(ByVal Value As String)
            If strPltDtlRealLoctionNo <> Value Then
                strPltDtlRealLoctionNo = Value

                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property PltDtlRealQty() As Decimal
        Get
            PltDtlRealQty = cPltDtlRealQty
        End Get
        Set(ByVal Value As Decimal)
            If cPltDtlRealQty <> Value Then
                cPltDtlRealQty = Value

                ChangeObjStatus()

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

                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property CheckPerSonNo() As String
        Get
            CheckPerSonNo = strCheckPerSonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPerSonNo <> Value Then
                strCheckPerSonNo = Value

                ChangeObjStatus()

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

                ChangeObjStatus()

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

                ChangeObjStatus()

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

                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property PltDtlFromType() As Integer
        Get
            PltDtlFromType = lPltDtlFromType
        End Get
        Set(ByVal Value As Integer)
            If lPltDtlFromType <> Value Then
                lPltDtlFromType = Value

                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property PltDtlError() As String
        Get
            PltDtlError = strPltDtlError
        End Get
        Set(ByVal Value As String)
            If strPltDtlError <> Value Then
                strPltDtlError = Value

                ChangeObjStatus()

            End If
        End Set
    End Property

    Public Property PltDtlErrorType() As Integer
        Get
            PltDtlErrorType = lPltDtlErrorType
        End Get
        Set(ByVal Value As Integer)
            If lPltDtlErrorType <> Value Then
                lPltDtlErrorType = Value

                ChangeObjStatus()

            End If
        End Set
    End Property

    ''' <summary>
    ''' Fills the object from the row with key lKey, or with the object's own ID when no key is
    ''' given, and sets the state to LOADED on success.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo errLoad

        ' A negative key means "use my own ID"; for a fresh object that is -1, so the next check
        ' ends the call.
        If lKey < 0 Then
            lKey = lInventoryPalletDtlID
        End If

        ' Returns False here without setting an error message and without clearing the fields.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False

        ' The load helper fills every field and the ID itself; a missing row makes it return
        ' False, which is routed to the error path below.
        If G_objService.DB_IsConnect Then
            If Not LoadDataFromDB(lKey) Then
                GoTo errLoad
            End If
            ' Keeps the key that was asked for as the object's ID.
            lInventoryPalletDtlID = lKey

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo errLoad
        End If

        ' Reached only after a successful load, so the object is not marked LOADED when the load
        ' fails.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_LOADED

        Exit Function

' Any failure, including a missing row, clears all fields back to defaults before the message is
' extended, so the object never keeps half-loaded data.
errLoad:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function


    ''' <summary>
    ''' Turns a stored row into the template for a new record. Example: an object loaded with key 42
    ''' calls CopyFromDB() with no key; the key becomes 42, which matches, so no read happens. The
    ''' ID becomes -1 and the state CREATE, and the next SaveToDB inserts a copy under a new ID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lInventoryPalletDtlID
        End If

        If lKey < 0 Then

            CopyFromDB = False

        ElseIf lKey = lInventoryPalletDtlID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_LOADED Then

            ' Fast path: the data is already in memory, so only the identity and state are reset.
            lInventoryPalletDtlID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_CREATE
            CopyFromDB = True

        Else
            ' Otherwise the row is read first, and the reset is applied only when the read
            ' succeeded.
            If LoadFromDB(lKey) Then
                lInventoryPalletDtlID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_CREATE

                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its state and returns True when the row is inserted, updated,
    ''' or needs no write.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo errSave

        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SB_OBJ_CREATE
                    strSQL = GetInsertSQL()
                    ' The insert SQL leaves out the ID column; the service returns the new key,
                    ' and a value of 0 or less counts as failure.
                    lInventoryPalletDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInventoryPalletDtlID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_LOADED
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo errSave
                    End If

                ' The update uses the current ID in its WHERE clause, so the ID must still be the
                ' loaded key.
                Case SysObjStatusConstants.SB_OBJ_MODIFY
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_LOADED
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo errSave
                    End If

                ' A loaded, unchanged object needs no database write and still counts as saved.
                Case SysObjStatusConstants.SB_OBJ_LOADED
                    SaveToDB = True
                    Exit Function

                ' Any other state (such as a pending delete) is refused with an error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo errSave

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo errSave

        End If

        Exit Function

errSave:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function

    ''' <summary>
    ''' Deletes the row with key lKey, or the object's own row when no key is given, then resets
    ''' this object whichever key was used.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo errDel

        If lKey < 0 Then
            lKey = lInventoryPalletDtlID
        End If

        ' After a successful delete the ID is -1, so a second Delete() with no key stops here with
        ' a message.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' The key is an Integer, so only a number goes into the statement text.
            strSQL = "Delete From WMSInventoryPalletDtl Where InventoryPalletDtlID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_CREATE
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo errDel
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo errDel
        End If

        ' Clears all fields and sets the ID to -1 after the row is removed, so a later SaveToDB
        ' inserts the cleared values as a new row.
        ClearData()

        Exit Function

errDel:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function

    ''' <summary>
    ''' Reads one row by key into all fields; returns False when no row matches, leaving the fields
    ''' unchanged.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo errLoad
        Dim rs As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From WMSInventoryPalletDtl Where InventoryPalletDtlID = " & lKey
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' An empty result is not an error here; the caller treats False as a missing record.
        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If


        ' Every column is passed through the service's conversion helpers before it is stored,
        ' numeric columns through SB_MyVal, text through SB_MyTrim, dates through DB_MyDate.
        lInventoryPalletDtlID = G_objService.SB_MyVal(rs.Fields("InventoryPalletDtlID").Value)
        lInventoryID = G_objService.SB_MyVal(rs.Fields("InventoryID").Value)
        lInventoryPalletID = G_objService.SB_MyVal(rs.Fields("InventoryPalletID").Value)
        lPalletDtlID = G_objService.SB_MyVal(rs.Fields("PalletDtlID").Value)
        lPalletDtlRestQty = G_objService.SB_MyVal(rs.Fields("PalletDtlRestQty").Value)
        strPalletDtlBarCode = G_objService.SB_MyTrim(rs.Fields("PalletDtlBarCode").Value)
        strPltDtlRealLoctionNo = G_objService.SB_MyTrim(rs.Fields("PltDtlRealLoctionNo").Value)
        cPltDtlRealQty = G_objService.SB_MyVal(rs.Fields("PltDtlRealQty").Value)
        lCheckFlag = G_objService.SB_MyVal(rs.Fields("CheckFlag").Value)
        strCheckPerSonNo = G_objService.SB_MyTrim(rs.Fields("CheckPerSonNo").Value)
        dtCheckDate = G_objService.DB_MyDate(rs.Fields("CheckDate").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        lPltDtlFromType = G_objService.SB_MyVal(rs.Fields("PltDtlFromType").Value)
        strPltDtlError = G_objService.SB_MyTrim(rs.Fields("PltDtlError").Value)
        lPltDtlErrorType = G_objService.SB_MyVal(rs.Fields("PltDtlErrorType").Value)
        rs.Close()

        Exit Function

errLoad:
        LoadDataFromDB = False
        ' Closes the recordset on the error path only if it was opened and is not already closed.
        If Not rs Is Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes every column, not just the changed ones, so the whole row is
    ''' made to match the object.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update WMSInventoryPalletDtl Set "
        strSQL = strSQL & "InventoryID=" & lInventoryID & ","
        strSQL = strSQL & "InventoryPalletID=" & lInventoryPalletID & ","
        strSQL = strSQL & "PalletDtlID=" & lPalletDtlID & ","
        strSQL = strSQL & "PalletDtlRestQty=" & lPalletDtlRestQty & ","
        ' Text values go through SB_FormatSQLString inside single quotes; numbers and dates are
        ' put into the text directly.
        strSQL = strSQL & "PalletDtlBarCode='" & G_objService.SB_FormatSQLString(strPalletDtlBarCode) & "',"
        strSQL = strSQL & "PltDtlRealLoctionNo='" & G_objService.SB_FormatSQLString(strPltDtlRealLoctionNo) & "',"
        strSQL = strSQL & "PltDtlRealQty=" & cPltDtlRealQty & ","
        strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
        strSQL = strSQL & "CheckPerSonNo='" & G_objService.SB_FormatSQLString(strCheckPerSonNo) & "',"
        ' Dates are written in the fixed pattern yyyy-MM-dd HH:mm:ss, the same pattern
        ' GetInsertSQL uses.
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "PltDtlFromType=" & lPltDtlFromType & ","
        strSQL = strSQL & "PltDtlError='" & G_objService.SB_FormatSQLString(strPltDtlError) & "',"
        strSQL = strSQL & "PltDtlErrorType=" & lPltDtlErrorType & ""
        strSQL = strSQL & " Where InventoryPalletDtlID=" & lInventoryPalletDtlID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT for every column except InventoryPalletDtlID, which the database assigns
    ''' and SaveToDB reads back.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into WMSInventoryPalletDtl ("
        strSQL = strSQL & "InventoryID,"
        strSQL = strSQL & "InventoryPalletID,"
        strSQL = strSQL & "PalletDtlID,"
        strSQL = strSQL & "PalletDtlRestQty,"
        strSQL = strSQL & "PalletDtlBarCode,"
        strSQL = strSQL & "PltDtlRealLoctionNo,"
        strSQL = strSQL & "PltDtlRealQty,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckPerSonNo,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "PltDtlFromType,"
        strSQL = strSQL & "PltDtlError,"
        strSQL = strSQL & "PltDtlErrorType"
        strSQL = strSQL & ") Values("
        ' The values are listed in the same order as the column names above; adding a column means
        ' changing both lists.
        strSQL = strSQL & lInventoryID & ","
        strSQL = strSQL & lInventoryPalletID & ","
        strSQL = strSQL & lPalletDtlID & ","
        strSQL = strSQL & lPalletDtlRestQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletDtlBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltDtlRealLoctionNo) & "',"
        strSQL = strSQL & cPltDtlRealQty & ","
        strSQL = strSQL & lCheckFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPerSonNo) & "',"
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & lPltDtlFromType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltDtlError) & "',"
        strSQL = strSQL & lPltDtlErrorType
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function


    ''' <summary>
    ''' Resets every field to the value a new object has and the state to CREATE; the parameter has
    ''' no effect in this code.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_CREATE
        ' All key fields become -1, the marker the key-taking methods read as "no row".
        lInventoryPalletDtlID = -1
        lInventoryID = -1
        lInventoryPalletID = -1
        lPalletDtlID = -1
        lPalletDtlRestQty = 0
        strPalletDtlBarCode = ""
        strPltDtlRealLoctionNo = ""
        cPltDtlRealQty = 0
        lCheckFlag = 0
        strCheckPerSonNo = ""
        ' Both dates get a fixed sentinel value by implicit string conversion, which Option Strict
        ' Off allows, so they are never left at the type's default.
        dtCheckDate = "1900-01-01"
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        lPltDtlFromType = 0
        strPltDtlError = ""
        lPltDtlErrorType = 0
    End Sub

    ''' <summary>
    ''' Called by the constructor; new objects get exactly the cleared state.
    ''' </summary>
    Private Sub SetDefaultNew()


        ClearData()
    End Sub

    ''' <summary>
    ''' Called by every data setter after a real change; it changes only LOADED, so a new object
    ''' stays CREATE and is still inserted rather than updated.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_CREATE

            Case CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_MODIFY

            ' A loaded object that has been edited becomes MODIFY, which makes SaveToDB issue an
            ' update.
            Case CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_LOADED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_MODIFY

            Case CalvoBex.SysConst.SysObjStatusConstants.SB_OBJ_TOBE_DELETE

        End Select
    End Sub
End Class
