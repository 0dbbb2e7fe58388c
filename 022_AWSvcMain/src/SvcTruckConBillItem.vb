' Maps one row of table SvcTruckConBillItem to an object and tracks whether the object must be
' inserted, updated or left alone. SetService must first hand over a connected service, because
' every database method goes through G_objService. LoadFromDB fills the fields through
' LoadDataFromDB and marks the object NORMAL. Property setters move a NORMAL object to CHANGED
' through ChangeObjStatus. SaveToDB reads the status to choose between the INSERT built by
' GetInsertSQL and the UPDATE built by GetUpdateSQL. Delete and ClearData both return the object
' to a blank NEW state.
Imports ADODB

''' <summary>
''' One instance holds one item row, and its status field decides what the next SaveToDB writes.
''' </summary>
Public Class SvcTruckConBillItem
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: NEW inserts, CHANGED updates, NORMAL writes nothing. ClearData sets it to
    ''' NEW, and a successful load or save sets it to NORMAL.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text rather than replace it, so earlier messages stay until
    ''' ErrorMessage is assigned.
    ''' </summary>
    Private strErrorMsg As String
    '实体成员 Start
    Private lSvcTruckConBillItemID As Integer
    Private lSvcTruckConBillID As Integer
    Private lTrkCargoItemID As Integer
    Private lConDetailID As Integer
    Private lOrderbillID As Integer
    Private lTruckConBillItemQty As Integer
    Private cTruckConBillItemWt As Decimal
    Private cTruckConBillItemVol As Decimal
    Private lTruckConBillItemArriQty As Integer
    Private cTruckConBillItemArriWt As Decimal
    Private cTruckConBillItemArriVol As Decimal
    Private lTruckConBillItemStatus As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    '实体成员 End

    Public Sub New()
        MyBase.New()
        ' Through ClearData a fresh object starts as NEW with -1 keys and zero amounts, so its
        ' first SaveToDB inserts a row.
        SetDefaultNew()
    End Sub
    '服务器接口
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        ' When the service is not connected, the call returns False and any service set earlier
        ' stays in use.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '对像状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writes the status directly without ChangeObjStatus, so a caller can force CHANGED to
            ' make the next save update, or NORMAL to make it skip.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If

        End Set
    End Property
    '错误信息
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    '实体成员 Start
    Public Property SvcTruckConBillItemID() As Integer
        Get
            SvcTruckConBillItemID = lSvcTruckConBillItemID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one does not mark the object dirty. It only changes
            ' which row the next UPDATE targets and which key LoadFromDB and Delete use by
            ' default.
            lSvcTruckConBillItemID = Value
        End Set
    End Property
    Public Property SvcTruckConBillID() As Integer
        Get
            SvcTruckConBillID = lSvcTruckConBillID
        End Get
        Set(ByVal Value As Integer)
            ' Each setter compares before assigning, so setting a value the field already holds
            ' leaves a NORMAL object NORMAL and SaveToDB then skips the database.
            If lSvcTruckConBillID <> Value Then
                lSvcTruckConBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkCargoItemID() As Integer
        Get
            TrkCargoItemID = lTrkCargoItemID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCargoItemID <> Value Then
                lTrkCargoItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConDetailID() As Integer
        Get
            ConDetailID = lConDetailID
        End Get
        Set(ByVal Value As Integer)
            If lConDetailID <> Value Then
                lConDetailID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderbillID() As Integer
        Get
            OrderbillID = lOrderbillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderbillID <> Value Then
                lOrderbillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckConBillItemQty() As Integer
        Get
            TruckConBillItemQty = lTruckConBillItemQty
        End Get
        Set(ByVal Value As Integer)
            If lTruckConBillItemQty <> Value Then
                lTruckConBillItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckConBillItemWt() As Decimal
        Get
            TruckConBillItemWt = cTruckConBillItemWt
        End Get
        Set(ByVal Value As Decimal)
            If cTruckConBillItemWt <> Value Then
                cTruckConBillItemWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckConBillItemVol() As Decimal
        Get
            TruckConBillItemVol = cTruckConBillItemVol
        End Get
        Set(ByVal Value As Decimal)
            If cTruckConBillItemVol <> Value Then
                cTruckConBillItemVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckConBillItemArriQty() As Integer
        Get
            TruckConBillItemArriQty = lTruckConBillItemArriQty
        End Get
        Set(ByVal Value As Integer)
            If lTruckConBillItemArriQty <> Value Then
                lTruckConBillItemArriQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckConBillItemArriWt() As Decimal
        Get
            TruckConBillItemArriWt = cTruckConBillItemArriWt
        End Get
        Set(ByVal Value As Decimal)
            If cTruckConBillItemArriWt <> Value Then
                cTruckConBillItemArriWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckConBillItemArriVol() As Decimal
        Get
            TruckConBillItemArriVol = cTruckConBillItemArriVol
        End Get
        Set(ByVal Value As Decimal)
            If cTruckConBillItemArriVol <> Value Then
                cTruckConBillItemArriVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckConBillItemStatus() As Integer
        Get
            TruckConBillItemStatus = lTruckConBillItemStatus
        End Get
        Set(ByVal Value As Integer)
            If lTruckConBillItemStatus <> Value Then
                lTruckConBillItemStatus = Value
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
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing over ""
            ' does not mark the object changed.
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '实体成员 End
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' A default key of -1 means "reload the current ID". When that ID is also negative, as on
        ' a cleared object, the method returns False without touching fields or the message.
        If lKey < 0 Then
            lKey = lSvcTruckConBillItemID
        End If
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' If no row matches, control goes to L1, where ClearData wipes every field. For
            ' example, LoadFromDB(42) with no row 42 leaves a NEW object with ID -1, never a
            ' half-filled one.
            If LoadDataFromDB(lKey) Then
                lSvcTruckConBillItemID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only after a successful read, so only a loaded object becomes NORMAL.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOC_NORMAL
        Exit Function
L1:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '复制一个记录，保存时再写入数据库
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lSvcTruckConBillItemID
        End If
        If lKey < 0 Then
            Return False
        Else
            ' When the key is the record already held unchanged, the fields are kept, the status is
            ' flipped to NEW and the ID becomes -1 as below; the insert leaves the ID column out,
            ' so SaveToDB replaces it with the new one.
            If lKey = lSvcTruckConBillItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOC_NORMAL Then
                lSvcTruckConBillItemID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOC_NEW
                Return True
            Else
                ' Reached for another key, or for the same key while the object is NEW or CHANGED.
                ' The row is re-read, so edits to a CHANGED object holding row 7 are lost when
                ' CopyFromDB(7) runs.
                If LoadFromDB(lKey) Then
                    ' Setting the ID to -1 and the status to NEW makes the next SaveToDB insert
                    ' the loaded values as a new row.
                    lSvcTruckConBillItemID = -1
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOC_NEW
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function
    '保存数据
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strsql As String
        If G_objService.DB_IsConnect() Then
            ' DELETE status, or any value set through ObjStatus outside the three handled ones,
            ' falls to Case Else and fails.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SOC_NEW
                    strsql = GetInsertSQL()
                    ' The ID is assigned before the check, so a failed insert leaves the returned
                    ' value (zero or below) in the ID while the status stays NEW.
                    lSvcTruckConBillItemID = G_objService.DB_GetInsertID(strsql, False)
                    If lSvcTruckConBillItemID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOC_NORMAL
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SOC_CHANGED
                    strsql = GetUpdateSQL()
                    ' The UPDATE targets the row by the current ID, so changing
                    ' SvcTruckConBillItemID first redirects the write to another row.
                    If G_objService.DB_ExecUpdateSQL(strsql, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOC_NORMAL
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the load or the last save, so the method reports
                ' success without touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.SOC_NORMAL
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
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '删除一个Record，用主键删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strsql As String
        If lKey < 0 Then
            lKey = lSvcTruckConBillItemID
        End If
        ' Unlike LoadFromDB, a missing key here sets a message before returning False.
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        Else
            Delete = False
            If G_objService.DB_IsConnect() Then
                ' The key is an Integer, so it is concatenated without quotes.
                strsql = "Delete From SvcTruckConBillItem Where SvcTruckConBillItemID= " & CStr(lKey)
                If G_objService.DB_ExecUpdateSQL(strsql, False) Then
                    ' Together with the ClearData call that follows, a successful delete leaves a
                    ' blank NEW object that can be filled and saved as a new row. On failure, the
                    ' fields are kept.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOC_NEW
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
            ClearData(False)
        End If
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim objrs As Recordset
        ' An empty recordset (EOF on open) means no row has the key. It is closed and the method
        ' returns False before any field is touched.
        objrs = G_objService.DB_ExecSelectSQL("Select * From SvcTruckConBillItem Where SvcTruckConBillItemID = " & CStr(lKey), False)
        If objrs.EOF Then
            objrs.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Columns are read by name, so their order in the table does not matter, but each named
        ' column must exist or control jumps to L0.
        lSvcTruckConBillItemID = G_objService.SB_MyVal(objrs.Fields("SvcTruckConBillItemID").Value)
        lSvcTruckConBillID = G_objService.SB_MyVal(objrs.Fields("SvcTruckConBillID").Value)
        lTrkCargoItemID = G_objService.SB_MyVal(objrs.Fields("TrkCargoItemID").Value)
        lConDetailID = G_objService.SB_MyVal(objrs.Fields("ConDetailID").Value)
        lOrderbillID = G_objService.SB_MyVal(objrs.Fields("OrderbillID").Value)
        lTruckConBillItemQty = G_objService.SB_MyVal(objrs.Fields("TruckConBillItemQty").Value)
        cTruckConBillItemWt = G_objService.SB_MyVal(objrs.Fields("TruckConBillItemWt").Value)
        cTruckConBillItemVol = G_objService.SB_MyVal(objrs.Fields("TruckConBillItemVol").Value)
        lTruckConBillItemArriQty = G_objService.SB_MyVal(objrs.Fields("TruckConBillItemArriQty").Value)
        cTruckConBillItemArriWt = G_objService.SB_MyVal(objrs.Fields("TruckConBillItemArriWt").Value)
        cTruckConBillItemArriVol = G_objService.SB_MyVal(objrs.Fields("TruckConBillItemArriVol").Value)
        lTruckConBillItemStatus = G_objService.SB_MyVal(objrs.Fields("TruckConBillItemStatus").Value)
        ' The date and the text column pass through the service's own converters, DB_MyDate and
        ' SB_MyTrim, instead of SB_MyVal.
        dtMakingDate = G_objService.DB_MyDate(objrs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objrs.Fields("MakingPersonNo").Value)
        objrs.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Fields read before the error keep their new values here, but LoadFromDB then calls
        ' ClearData, so the caller never sees them.
        If Not objrs Is Nothing AndAlso objrs.State <> ObjectStateEnum.adStateClosed Then objrs.Close()
        Return False
    End Function
    '自定义的方法 Start
    Friend Function GetUpdateSQL() As String
        Dim strsql As String
        strsql = "Update SvcTruckConBillItem Set "
        strsql = strsql & "SvcTruckConBillID=" & CStr(lSvcTruckConBillID) & ","
        strsql = strsql & "TrkCargoItemID=" & CStr(lTrkCargoItemID) & ","
        strsql = strsql & "ConDetailID=" & CStr(lConDetailID) & ","
        strsql = strsql & "OrderbillID=" & CStr(lOrderbillID) & ","
        strsql = strsql & "TruckConBillItemQty=" & CStr(lTruckConBillItemQty) & ","
        strsql = strsql & "TruckConBillItemWt=" & CStr(cTruckConBillItemWt) & ","
        strsql = strsql & "TruckConBillItemVol=" & CStr(cTruckConBillItemVol) & ","
        strsql = strsql & "TruckConBillItemArriQty=" & CStr(lTruckConBillItemArriQty) & ","
        strsql = strsql & "TruckConBillItemArriWt=" & CStr(cTruckConBillItemArriWt) & ","
        strsql = strsql & "TruckConBillItemArriVol=" & CStr(cTruckConBillItemArriVol) & ","
        strsql = strsql & "TruckConBillItemStatus=" & CStr(lTruckConBillItemStatus) & ","
        ' The date is formatted as text in a fixed pattern and quoted, so the default 1900-01-01
        ' from ClearData is stored as 1900-01-01 00:00:00.
        strsql = strsql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Only the text column passes through SB_FormatSQLString and is wrapped in quotes. Numbers
        ' are inserted bare through CStr.
        strsql = strsql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strsql = strsql & " Where SvcTruckConBillItemID=" & CStr(lSvcTruckConBillItemID)
        GetUpdateSQL = strsql
    End Function
    ''' <summary>
    ''' The column list and the value list must stay in the same order. A new column has to be added
    ''' to both lists, and also to GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strsql As String
        ' SvcTruckConBillItemID is left out, so the database assigns the key that SaveToDB reads
        ' back through DB_GetInsertID.
        strsql = "Insert Into SvcTruckConBillItem ("
        strsql = strsql & "SvcTruckConBillID,"
        strsql = strsql & "TrkCargoItemID,"
        strsql = strsql & "ConDetailID,"
        strsql = strsql & "OrderbillID,"
        strsql = strsql & "TruckConBillItemQty,"
        strsql = strsql & "TruckConBillItemWt,"
        strsql = strsql & "TruckConBillItemVol,"
        strsql = strsql & "TruckConBillItemArriQty,"
        strsql = strsql & "TruckConBillItemArriWt,"
        strsql = strsql & "TruckConBillItemArriVol,"
        strsql = strsql & "TruckConBillItemStatus,"
        strsql = strsql & "MakingDate,"
        strsql = strsql & "MakingPersonNo"
        strsql = strsql & ") Values("
        strsql = strsql & CStr(lSvcTruckConBillID) & ","
        strsql = strsql & CStr(lTrkCargoItemID) & ","
        strsql = strsql & CStr(lConDetailID) & ","
        strsql = strsql & CStr(lOrderbillID) & ","
        strsql = strsql & CStr(lTruckConBillItemQty) & ","
        strsql = strsql & CStr(cTruckConBillItemWt) & ","
        strsql = strsql & CStr(cTruckConBillItemVol) & ","
        strsql = strsql & CStr(lTruckConBillItemArriQty) & ","
        strsql = strsql & CStr(cTruckConBillItemArriWt) & ","
        strsql = strsql & CStr(cTruckConBillItemArriVol) & ","
        strsql = strsql & CStr(lTruckConBillItemStatus) & ","
        strsql = strsql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strsql = strsql & ")"
        GetInsertSQL = strsql
    End Function

    ''' <summary>
    ''' Resets the object to a blank NEW state: ID and reference keys to -1, quantities, weights,
    ''' volumes and status to 0, and the text to "". LoadFromDB, Delete and the constructor all rely
    ''' on this reset.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOC_NEW
        lSvcTruckConBillItemID = -1
        lSvcTruckConBillID = -1
        lTrkCargoItemID = -1
        lConDetailID = -1
        lOrderbillID = -1
        lTruckConBillItemQty = 0
        cTruckConBillItemWt = 0
        cTruckConBillItemVol = 0
        lTruckConBillItemArriQty = 0
        cTruckConBillItemArriWt = 0
        cTruckConBillItemArriVol = 0
        lTruckConBillItemStatus = 0
        ' A fixed placeholder date, so the DateTime field never holds the type's own minimum when
        ' formatted into SQL.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
    End Sub
    '自定义的方法 End
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SOC_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.SOC_CHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.SOC_NORMAL
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOC_CHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.SOC_DELETE
        End Select
    End Sub

    ''' <summary>
    ''' Kept separate from ClearData so that the constructor does not depend on the public ClearData
    ''' signature.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub
End Class
