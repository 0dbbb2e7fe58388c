Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst


Public Class PriTrkFeeOP
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that decides what SaveToDB does. New means insert, OldData means update, and
    ''' Data means the fields match the stored row. ChangeObjStatus and the load, copy, save and
    ''' delete methods move it between these values.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' The failing branch sets this text and the L1 handler then appends ErrorToString(). A load
    ''' that finds no row adds no text of its own, so earlier messages can remain.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, where -1 means no stored row. It is the default key for LoadFromDB, CopyFromDB and
    ''' Delete, and the WHERE key of the update.
    ''' </summary>
    Private lPriTrkFeeOPID As Integer
    Private lTrkFeeOPType As Integer
    Private strCustomerNo As String
    Private cFrtFeeMin As Decimal
    Private cFrtFeeRt As Decimal
    Private cFrtFeeWt As Decimal
    Private cFrtFeeVol As Decimal
    Private cFrtFeeQty As Decimal
    Private cFrtFeePercent As Decimal
    Private cFrtFeeBk As Decimal
    Private strFrtFeeFormular As String
    ''' <summary>
    ''' The link fields default to -1 in ClearData, while the fee amounts and the type default to 0.
    ''' </summary>
    Private lPriTrkMainID As Integer
    Private lPriTrkDetailID As Integer
    Private strTrkFeeGroupNo As String


    ''' <summary>
    ''' Every instance starts blank and in New state through ClearData. SetService must still supply
    ''' a connected G_objService before any database method is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' The service is accepted only if it is already connected. When this returns False, the
    ''' previous G_objService is kept.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


    ''' <summary>
    ''' The setter bypasses ChangeObjStatus, so a caller can force any state. For example, setting
    ''' Data makes SaveToDB a no-op, and setting OldData forces an update.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lNewValue As SysObjStatusConstants)
            If lObjStatus <> lNewValue Then
                lObjStatus = lNewValue
            End If
        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' The key setter does not mark the object as changed. Altering it only redirects which row
    ''' LoadFromDB, Delete and the update statement target.
    ''' </summary>
    Public Property PriTrkFeeOPID() As Integer
        Get
            PriTrkFeeOPID = lPriTrkFeeOPID
        End Get
        Set(ByVal lNewValue As Integer)
            lPriTrkFeeOPID = lNewValue
        End Set
    End Property

    ''' <summary>
    ''' Each data setter marks the object changed only when the value really differs. Assigning an
    ''' equal value leaves a loaded object in Data state, so SaveToDB skips the write.
    ''' </summary>
    Public Property TrkFeeOPType() As Integer
        Get
            TrkFeeOPType = lTrkFeeOPType
        End Get
        Set(ByVal lNewValue As Integer)
            If lTrkFeeOPType <> lNewValue Then
                lTrkFeeOPType = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal strNewValue As String)
            If strCustomerNo <> strNewValue Then
                strCustomerNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrtFeeMin() As Decimal
        Get
            FrtFeeMin = cFrtFeeMin
        End Get
        Set(ByVal dblNewValue As Decimal)
            If cFrtFeeMin <> dblNewValue Then
                cFrtFeeMin = dblNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrtFeeRt() As Decimal
        Get
            FrtFeeRt = cFrtFeeRt
        End Get
        Set(ByVal dblNewValue As Decimal)
            If cFrtFeeRt <> dblNewValue Then
                cFrtFeeRt = dblNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrtFeeWt() As Decimal
        Get
            FrtFeeWt = cFrtFeeWt
        End Get
        Set(ByVal dblNewValue As Decimal)
            If cFrtFeeWt <> dblNewValue Then
                cFrtFeeWt = dblNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrtFeeVol() As Decimal
        Get
            FrtFeeVol = cFrtFeeVol
        End Get
        Set(ByVal dblNewValue As Decimal)
            If cFrtFeeVol <> dblNewValue Then
                cFrtFeeVol = dblNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrtFeeQty() As Decimal
        Get
            FrtFeeQty = cFrtFeeQty
        End Get
        Set(ByVal dblNewValue As Decimal)
            If cFrtFeeQty <> dblNewValue Then
                cFrtFeeQty = dblNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrtFeePercent() As Decimal
        Get
            FrtFeePercent = cFrtFeePercent
        End Get
        Set(ByVal dblNewValue As Decimal)
            If cFrtFeePercent <> dblNewValue Then
                cFrtFeePercent = dblNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrtFeeBk() As Decimal
        Get
            FrtFeeBk = cFrtFeeBk
        End Get
        Set(ByVal dblNewValue As Decimal)
            If cFrtFeeBk <> dblNewValue Then
                cFrtFeeBk = dblNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrtFeeFormular() As String
        Get
            FrtFeeFormular = strFrtFeeFormular
        End Get
        Set(ByVal strNewValue As String)
            If strFrtFeeFormular <> strNewValue Then
                strFrtFeeFormular = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriTrkMainID() As Integer
        Get
            PriTrkMainID = lPriTrkMainID
        End Get
        Set(ByVal lNewValue As Integer)
            If lPriTrkMainID <> lNewValue Then
                lPriTrkMainID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriTrkDetailID() As Integer
        Get
            PriTrkDetailID = lPriTrkDetailID
        End Get
        Set(ByVal lNewValue As Integer)
            If lPriTrkDetailID <> lNewValue Then
                lPriTrkDetailID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkFeeGroupNo() As String
        Get
            TrkFeeGroupNo = strTrkFeeGroupNo
        End Get
        Set(ByVal strNewValue As String)
            If strTrkFeeGroupNo <> strNewValue Then
                strTrkFeeGroupNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads one row by key, falling back to the current ID when the key is omitted or negative. If
    ''' both are negative it returns False without touching the fields or the message. Any later
    ''' failure, including a missing row, clears the object so it is New with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lPriTrkFeeOPID
        End If
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect() = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The key is stored only after a successful read, so a failed read never leaves a
        ' half-loaded object carrying the requested key.
        If LoadDataFromDB(lKey) = True Then
            lPriTrkFeeOPID = lKey
            LoadFromDB = True
        Else
            GoTo L1
        End If

        ' Marks the fields as matching the stored row, so a SaveToDB straight after loading runs
        ' no SQL.
        lObjStatus = SysObjStatusConstants.SysObjStatusData
        Exit Function

L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a stored row into a template for a new record: the fields are kept, the key is dropped
    ''' and the state becomes New, so the next SaveToDB inserts a copy.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lPriTrkFeeOPID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' Shortcut when the same row is already loaded and unchanged: nothing is re-read. The key
        ' becomes -1 and the state New, as after a reload, and SaveToDB
        ' sets the newly inserted key.
        If lKey = lPriTrkFeeOPID And lObjStatus = SysObjStatusConstants.SysObjStatusData Then
            lPriTrkFeeOPID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
            Exit Function
        End If

        ' If the load fails, LoadFromDB has already run ClearData, so a failed copy leaves a blank
        ' New object.
        If LoadFromDB(lKey) = True Then
            lPriTrkFeeOPID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' Dispatches on lObjStatus. New inserts and takes the generated key, OldData updates the row
    ''' keyed by lPriTrkFeeOPID, and Data returns True with no SQL. Every other state fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect() = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Dim strSQL As String

        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
                strSQL = GetInsertSQL()
                ' The DB_GetInsertID result becomes the key whatever it is, and only a value above
                ' 0 counts as success. If 0 comes back, lPriTrkFeeOPID becomes 0, the state stays
                ' New and the method returns False.
                lPriTrkFeeOPID = G_objService.DB_GetInsertID(strSQL, False)
                If lPriTrkFeeOPID > 0 Then
                    lObjStatus = SysObjStatusConstants.SysObjStatusData
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If
            Case SysObjStatusConstants.SysObjStatusOldData
                strSQL = GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    ' After a successful update the object again matches the row, so repeated
                    ' saves do nothing until a setter changes a field.
                    lObjStatus = SysObjStatusConstants.SysObjStatusData
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If
            Case SysObjStatusConstants.SysObjStatusData
                SaveToDB = True
                Exit Function
            ' SysObjStatusOldNew and any unknown value land here and are reported as a state
            ' error.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by the given key or, when none is given, by the current ID. If the key is still
    ''' negative it sets a message and returns False before any SQL runs.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lPriTrkFeeOPID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() = True Then
            Dim strSQL As String
            strSQL = "Delete From PriTrkFeeOP Where PriTrkFeeOPID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNew                    '// 赋予对象新状态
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

        ' Runs after every successful delete, even when lKey named a different row from the loaded
        ' one. The object is therefore always left blank, New, with ID -1.
        ClearData()

        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fills the fields from the first matching row without changing lObjStatus or the key;
    ''' LoadFromDB decides both. An empty result returns False without adding a message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL("Select * From PriTrkFeeOP Where PriTrkFeeOPID = " & lKey, False)

        If rs.EOF = True Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim before being
        ' stored.
        lTrkFeeOPType = G_objService.SB_MyVal(rs.Fields("TrkFeeOPType").Value)
        strCustomerNo = G_objService.SB_MyTrim(rs.Fields("CustomerNo").Value)
        cFrtFeeMin = G_objService.SB_MyVal(rs.Fields("FrtFeeMin").Value)
        cFrtFeeRt = G_objService.SB_MyVal(rs.Fields("FrtFeeRt").Value)
        cFrtFeeWt = G_objService.SB_MyVal(rs.Fields("FrtFeeWt").Value)
        cFrtFeeVol = G_objService.SB_MyVal(rs.Fields("FrtFeeVol").Value)
        cFrtFeeQty = G_objService.SB_MyVal(rs.Fields("FrtFeeQty").Value)
        cFrtFeePercent = G_objService.SB_MyVal(rs.Fields("FrtFeePercent").Value)
        cFrtFeeBk = G_objService.SB_MyVal(rs.Fields("FrtFeeBk").Value)
        strFrtFeeFormular = G_objService.SB_MyTrim(rs.Fields("FrtFeeFormular").Value)
        lPriTrkMainID = G_objService.SB_MyVal(rs.Fields("PriTrkMainID").Value)
        lPriTrkDetailID = G_objService.SB_MyVal(rs.Fields("PriTrkDetailID").Value)
        strTrkFeeGroupNo = G_objService.SB_MyTrim(rs.Fields("TrkFeeGroupNo").Value)
        rs.Close()

        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rs Is Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes every column, not just the changed ones, keyed by
    ''' lPriTrkFeeOPID. Text values go through SB_FormatSQLString inside single quotes, and numbers
    ''' are concatenated as they are.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update PriTrkFeeOP Set "
        strSQL = strSQL & "TrkFeeOPType=" & lTrkFeeOPType & ","
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "FrtFeeMin=" & cFrtFeeMin & ","
        strSQL = strSQL & "FrtFeeRt=" & cFrtFeeRt & ","
        strSQL = strSQL & "FrtFeeWt=" & cFrtFeeWt & ","
        strSQL = strSQL & "FrtFeeVol=" & cFrtFeeVol & ","
        strSQL = strSQL & "FrtFeeQty=" & cFrtFeeQty & ","
        strSQL = strSQL & "FrtFeePercent=" & cFrtFeePercent & ","
        strSQL = strSQL & "FrtFeeBk=" & cFrtFeeBk & ","
        strSQL = strSQL & "FrtFeeFormular='" & G_objService.SB_FormatSQLString(strFrtFeeFormular) & "',"
        strSQL = strSQL & "PriTrkMainID=" & lPriTrkMainID & ","
        strSQL = strSQL & "PriTrkDetailID=" & lPriTrkDetailID & ","
        strSQL = strSQL & "TrkFeeGroupNo='" & G_objService.SB_FormatSQLString(strTrkFeeGroupNo) & "'"
        strSQL = strSQL & " Where PriTrkFeeOPID=" & lPriTrkFeeOPID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The value list below must keep the same order as this column list. The key column is not
    ''' listed; its value comes back from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into PriTrkFeeOP ("
        strSQL = strSQL & "TrkFeeOPType,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "FrtFeeMin,"
        strSQL = strSQL & "FrtFeeRt,"
        strSQL = strSQL & "FrtFeeWt,"
        strSQL = strSQL & "FrtFeeVol,"
        strSQL = strSQL & "FrtFeeQty,"
        strSQL = strSQL & "FrtFeePercent,"
        strSQL = strSQL & "FrtFeeBk,"
        strSQL = strSQL & "FrtFeeFormular,"
        strSQL = strSQL & "PriTrkMainID,"
        strSQL = strSQL & "PriTrkDetailID,"
        strSQL = strSQL & "TrkFeeGroupNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lTrkFeeOPType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & cFrtFeeMin & ","
        strSQL = strSQL & cFrtFeeRt & ","
        strSQL = strSQL & cFrtFeeWt & ","
        strSQL = strSQL & cFrtFeeVol & ","
        strSQL = strSQL & cFrtFeeQty & ","
        strSQL = strSQL & cFrtFeePercent & ","
        strSQL = strSQL & cFrtFeeBk & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFrtFeeFormular) & "',"
        strSQL = strSQL & lPriTrkMainID & ","
        strSQL = strSQL & lPriTrkDetailID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkFeeGroupNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its blank value and the state to New. The constructor, a failed load
    ''' and a successful delete all rely on this.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        lPriTrkFeeOPID = -1
        lTrkFeeOPType = 0
        strCustomerNo = ""
        cFrtFeeMin = 0.0
        cFrtFeeRt = 0.0
        cFrtFeeWt = 0.0
        cFrtFeeVol = 0.0
        cFrtFeeQty = 0.0
        cFrtFeePercent = 0.0
        cFrtFeeBk = 0.0
        strFrtFeeFormular = ""
        lPriTrkMainID = -1
        lPriTrkDetailID = -1
        strTrkFeeGroupNo = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Only Data moves, to OldData. New stays New so an unsaved object still inserts, OldData stays
    ''' as it is, and OldNew is left untouched.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
            Case SysObjStatusConstants.SysObjStatusOldData
            Case SysObjStatusConstants.SysObjStatusData
                lObjStatus = SysObjStatusConstants.SysObjStatusOldData
            Case SysObjStatusConstants.SysObjStatusOldNew

        End Select
    End Sub

End Class
