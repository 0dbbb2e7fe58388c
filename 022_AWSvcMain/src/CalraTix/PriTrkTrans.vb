' Represents one PriTrkTrans row that ties together a PriTrkMain, a PriTrkDetail and two
' PriTrkFeeOP objects, and tracks edits through a status of New, Changed or Saved. SetService must
' run on a connected server first, because it passes G_objService to the four linked objects that
' every database call uses. LoadFromDB reads this row and then loads the linked objects by the IDs
' it holds. SaveToDB in New status saves the linked objects first, passing each generated ID on to
' the next, and inserts this row last. Failures append to ErrorMessage and come back as a False
' return.
Imports AWSvcMain
Imports CalvoBex.SysConst

Namespace Global.CalraTix
Public Class PriTrkTrans
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Decides which branch SaveToDB takes; the data setters move it from Saved to Changed through
    ''' ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Methods only append to this text and none of them resets it, so it can still hold messages
    ''' from earlier failed calls.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 means no stored row yet; ClearData sets it, and LoadFromDB and Delete treat a negative
    ''' key as none.
    ''' </summary>
    Private lPriTrkTransID As Integer
    Private lPriTrkTransType As Integer
    ''' <summary>
    ''' Filled from oTrkMain after its insert in SaveToDB, or read from the row in LoadDataFromDB.
    ''' </summary>
    Private lPriTrkMainID As Integer
    Private lPriTrkDetailID As Integer
    Private strLinerNo As String
    Private cDistanceCount As Decimal
    Private cUseOilCount As Decimal

    ''' <summary>
    ''' The four linked objects are created once in New and then reused; ClearData and the loads
    ''' change their contents but never replace them.
    ''' </summary>
    Private oTrkMain As PriTrkMain
    Private oTrkDetail As PriTrkDetail
    Private oTrkMainFee As PriTrkFeeOP
    Private oTrkDetailFee As PriTrkFeeOP
#Region "设置服务组件"
    ''' <summary>
    ''' The linked objects must exist before SetDefaultNew, because ClearData calls ClearData on
    ''' each of them.
    ''' </summary>
    Public Sub New()
        oTrkMain = New PriTrkMain
        oTrkDetail = New PriTrkDetail
        oTrkMainFee = New PriTrkFeeOP
        oTrkDetailFee = New PriTrkFeeOP

        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' When the server is not connected, it returns False and stores nothing, so the linked objects
    ''' keep whatever service they had before.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            oTrkMain.SetService(G_objService)
            oTrkDetail.SetService(G_objService)
            oTrkMainFee.SetService(G_objService)
            oTrkDetailFee.SetService(G_objService)

            Return True
        Else
            Return False
        End If
    End Function
#End Region
#Region "对象属性"
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' The status is written directly and skips ChangeObjStatus; CopyFromDB uses this to
            ' force the linked objects back to New.
            If Not lObjStatus = Value Then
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
    ''' The key does not mark the object Changed, because GetUpdateSQL uses it only in the Where
    ''' clause. Changing it on a Changed object points the update at a different row.
    ''' </summary>
    Public Property PriTrkTransID() As Integer
        Get
            PriTrkTransID = lPriTrkTransID
        End Get
        Set(ByVal Value As Integer)
            lPriTrkTransID = Value
        End Set
    End Property
    Public Property PriTrkTransType() As Integer
        Get
            PriTrkTransType = lPriTrkTransType
        End Get
        Set(ByVal Value As Integer)
            ' Assigning the same value returns early, so an unchanged assignment does not turn a
            ' Saved object into Changed.
            If lPriTrkTransType = Value Then Exit Property
            lPriTrkTransType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property PriTrkMainID() As Integer
        Get
            PriTrkMainID = lPriTrkMainID
        End Get
        Set(ByVal Value As Integer)
            If lPriTrkMainID = Value Then Exit Property
            lPriTrkMainID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property PriTrkDetailID() As Integer
        Get
            PriTrkDetailID = lPriTrkDetailID
        End Get
        Set(ByVal Value As Integer)
            If lPriTrkDetailID = Value Then Exit Property
            lPriTrkDetailID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal Value As String)
            ' VB string equality counts Nothing and "" as equal, so switching between them leaves
            ' the status as it is.
            If strLinerNo = Value Then Exit Property
            strLinerNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property DistanceCount() As Decimal
        Get
            DistanceCount = cDistanceCount
        End Get
        Set(ByVal Value As Decimal)
            If cDistanceCount = Value Then Exit Property
            cDistanceCount = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property UseOilCount() As Decimal
        Get
            UseOilCount = cUseOilCount
        End Get
        Set(ByVal Value As Decimal)
            If cUseOilCount = Value Then Exit Property
            cUseOilCount = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Returns the live linked instance, so edits made through it are what SaveToDB later writes.
    ''' </summary>
    Public ReadOnly Property Obj_TrkMain() As PriTrkMain
        Get
            Return oTrkMain
        End Get
    End Property
    Public ReadOnly Property Obj_TrkDetail() As PriTrkDetail
        Get
            Return oTrkDetail
        End Get
    End Property
    Public ReadOnly Property Obj_TrkMainFee() As PriTrkFeeOP
        Get
            Return oTrkMainFee
        End Get
    End Property
    Public ReadOnly Property Obj_TrkDetailFee() As PriTrkFeeOP
        Get
            Return oTrkDetailFee
        End Get
    End Property
#End Region
#Region "对象操作"
    ''' <summary>
    ''' With no argument, it reloads the current ID; for example, with PriTrkTransID 42,
    ''' LoadFromDB() reads row 42. A key that is still negative returns False and leaves the object
    ''' untouched.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lPriTrkTransID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The main and detail objects load first, because each fee object is found through
                ' the PriTrkFeeOPID that they carry. The results of these loads are not checked.
                oTrkMain.LoadFromDB(lPriTrkMainID)
                oTrkDetail.LoadFromDB(lPriTrkDetailID)
                oTrkMainFee.LoadFromDB(oTrkMain.PriTrkFeeOPID)
                oTrkDetailFee.LoadFromDB(oTrkDetail.PriTrkFeeOPID)

                ' The ID is replaced only after the row was found, so a failed load never claims a
                ' key it did not read.
                lPriTrkTransID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Saved is set here because LoadDataFromDB writes the fields directly and never goes
        ' through the setters.
        lObjStatus = SysObjStatusConstants.StatusSaved
        Exit Function
L1:
        ' On failure, all fields and linked objects are reset to New defaults, so none of the
        ' previously loaded data is left behind.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPriTrkTransID
        If lKey < 0 Then Exit Function

        ' When the key is the record already loaded and unchanged, nothing is reread. Every object
        ' is just marked New, so the next SaveToDB inserts fresh rows. The ID becomes -1 as below
        ' until that insert sets it.
        If lKey = lPriTrkTransID And lObjStatus = SysObjStatusConstants.StatusSaved Then
            lPriTrkTransID = -1
            lObjStatus = SysObjStatusConstants.StatusNew
            oTrkMain.ObjStatus = SysObjStatusConstants.StatusNew
            oTrkDetail.ObjStatus = SysObjStatusConstants.StatusNew
            oTrkMainFee.ObjStatus = SysObjStatusConstants.StatusNew
            oTrkDetailFee.ObjStatus = SysObjStatusConstants.StatusNew

            Return True
        Else
            ' Loads the row and its linked objects, then marks everything New just like the branch
            ' above.
            If LoadFromDB(lKey) Then
                lPriTrkTransID = -1
                lObjStatus = SysObjStatusConstants.StatusNew
                oTrkMain.ObjStatus = SysObjStatusConstants.StatusNew
                oTrkDetail.ObjStatus = SysObjStatusConstants.StatusNew
                oTrkMainFee.ObjStatus = SysObjStatusConstants.StatusNew
                oTrkDetailFee.ObjStatus = SysObjStatusConstants.StatusNew

                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Select Case (lObjStatus)
                Case SysObjStatusConstants.StatusNew
                    ' Example: the main fee is saved and gets ID 7, the main gets 10 with fee 7,
                    ' the detail gets 20 with main 10 and fee 7, and the row is inserted with main
                    ' 10 and detail 20.
                    If oTrkMainFee.SaveToDB() Then
                        oTrkMain.PriTrkFeeOPID = oTrkMainFee.PriTrkFeeOPID
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                    If oTrkMain.SaveToDB() Then
                        lPriTrkMainID = oTrkMain.PriTrkMainID
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                    ' The detail takes the main's fee ID, not one from oTrkDetailFee.
                    oTrkDetail.PriTrkMainID = lPriTrkMainID
                    oTrkDetail.PriTrkFeeOPID = oTrkMain.PriTrkFeeOPID
                    If oTrkDetail.SaveToDB() Then
                        lPriTrkDetailID = oTrkDetail.PriTrkDetailID
                        oTrkMainFee.PriTrkMainID = lPriTrkMainID
                        oTrkMainFee.PriTrkDetailID = oTrkDetail.PriTrkDetailID
                        ' The main fee is saved a second time so that it stores the main and
                        ' detail IDs, which did not exist at its first save.
                        If oTrkMainFee.SaveToDB() Then
                        Else
                            strErrorMsg = "新增数据错误!"
                            GoTo L1
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                    ' This row is inserted only after every linked save succeeded, with the
                    ' linked IDs gathered above.
                    Dim strSQL As String = GetInsertSQL()
                    ' A returned ID of zero or less counts as a failed insert.
                    lPriTrkTransID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPriTrkTransID > 0 Then
                        lObjStatus = SysObjStatusConstants.StatusSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' Only this row is updated here; the linked objects are not saved on this branch.
                Case SysObjStatusConstants.StatusChanged
                    Dim strSQL As String = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.StatusSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so it succeeds without touching
                ' the database.
                Case SysObjStatusConstants.StatusSaved
                    SaveToDB = True
                ' Any other status, such as Deleted, fails.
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
        SaveToDB = False
    End Function

    ''' <summary>
    ''' A negative key, with no current ID to fall back on, fails at once with a message.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lPriTrkTransID
        If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function

        Delete = False
        ' The row is read before it is deleted so that lPriTrkMainID and lPriTrkDetailID hold its
        ' own linked IDs for the deletes below.
        If G_objService.DB_IsConnect And LoadDataFromDB(lKey) Then
            Dim strSQL As String = "Delete From PriTrkTrans Where PriTrkTransID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Only the main and detail rows are deleted by their IDs; the results of these
                ' deletes are not checked.
                oTrkMain.Delete(lPriTrkMainID)
                oTrkDetail.Delete(lPriTrkDetailID)
                lObjStatus = SysObjStatusConstants.StatusNew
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

        ' After a successful delete, the object is reset to an empty New state with ID -1.
        ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Writes the fields directly and never through the setters, so it leaves the status alone; its
    ''' callers set it. A missing row returns False without adding a message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim lRes As Boolean
        Dim rsTemp As ADODB.Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From PriTrkTrans Where PriTrkTransID = " & lKey, False)
        If rsTemp.EOF Then rsTemp.Close() : LoadDataFromDB = False : Exit Function

        lRes = True
        lPriTrkTransType = CInt(G_objService.SB_MyVal(rsTemp.Fields("PriTrkTransType").Value))
        lPriTrkMainID = CInt(G_objService.SB_MyVal(rsTemp.Fields("PriTrkMainID").Value))
        lPriTrkDetailID = CInt(G_objService.SB_MyVal(rsTemp.Fields("PriTrkDetailID").Value))
        strLinerNo = G_objService.SB_MyTrim(rsTemp.Fields("LinerNo").Value)
        cDistanceCount = CDec(G_objService.SB_MyVal(rsTemp.Fields("DistanceCount").Value))
        cUseOilCount = CDec(G_objService.SB_MyVal(rsTemp.Fields("UseOilCount").Value))
        rsTemp.Close()

        Return lRes
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only when it exists and is still open, since the error may have
        ' come before it was opened or after it was closed.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
        LoadDataFromDB = False
    End Function

#End Region
#Region "子函数"
    ''' <summary>
    ''' Writes all six columns whatever changed, and LinerNo goes through SB_FormatSQLString inside
    ''' quotes.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update PriTrkTrans Set "
        strSQL = strSQL & "PriTrkTransType=" & lPriTrkTransType & ","
        strSQL = strSQL & "PriTrkMainID=" & lPriTrkMainID & ","
        strSQL = strSQL & "PriTrkDetailID=" & lPriTrkDetailID & ","
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "DistanceCount=" & cDistanceCount & ","
        strSQL = strSQL & "UseOilCount=" & cUseOilCount & ""
        strSQL = strSQL & " Where PriTrkTransID=" & lPriTrkTransID

        Return strSQL
    End Function
    ''' <summary>
    ''' PriTrkTransID is left out of the insert and taken from DB_GetInsertID. Example: type 1, main
    ''' 10, detail 20, liner A1, distance 120, oil 30 gives Values(1,10,20,'A1',120,30).
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into PriTrkTrans ("
        strSQL = strSQL & "PriTrkTransType,"
        strSQL = strSQL & "PriTrkMainID,"
        strSQL = strSQL & "PriTrkDetailID,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "DistanceCount,"
        strSQL = strSQL & "UseOilCount"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "" & lPriTrkTransType & ","
        strSQL = strSQL & "" & lPriTrkMainID & ","
        strSQL = strSQL & "" & lPriTrkDetailID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "" & cDistanceCount & ","
        strSQL = strSQL & "" & cUseOilCount & ""
        strSQL = strSQL & ")"

        Return strSQL
    End Function
#End Region
#Region "系统函数"
    ''' <summary>
    ''' Sets the IDs to -1 and the type to 0, and clears each linked object the same way.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.StatusNew

        lPriTrkTransID = -1
        lPriTrkTransType = 0
        lPriTrkMainID = -1
        lPriTrkDetailID = -1
        strLinerNo = ""
        cDistanceCount = 0
        cUseOilCount = 0

        oTrkMain.ClearData(False)
        oTrkDetail.ClearData(False)
        oTrkMainFee.ClearData(False)
        oTrkDetailFee.ClearData(False)
    End Sub
    ''' <summary>
    ''' Runs once from New, so a fresh object starts cleared with New status.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Saved becomes Changed. A New object stays New, so it is still inserted rather than
    ''' updated, and Deleted stays as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.StatusNew
            Case SysObjStatusConstants.StatusChanged
            Case SysObjStatusConstants.StatusSaved
                lObjStatus = SysObjStatusConstants.StatusChanged
            Case SysObjStatusConstants.StatusDeleted
        End Select
    End Sub
#End Region

End Class
End Namespace
