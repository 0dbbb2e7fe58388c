' Maps one row of the StkFeeItem table to an in-memory object that tracks whether it is new,
' edited or in step with the database. Property setters compare before assigning and call
' ChangeObjStatus, which moves a Saved object to Modified; SaveToDB then picks INSERT or UPDATE
' from that status, while LoadFromDB, CopyFromDB and Delete reset it. All database work goes
' through the module-level G_objService, so SetService (or another assignment of that field) must
' come before any load, save or delete. Ten fee amounts live in an array exposed through the
' default indexed property and stored in columns FeeCount1 to FeeCount10.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports ADODB

Public Class StkFeeItem

    ''' <summary>
    ''' Lifecycle state that decides what SaveToDB does; ClearData starts it at SSC_New.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text is only ever appended to, so ErrorMessage can carry text from several failed
    ''' calls.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 marks an object with no database row yet; SaveToDB fills it with the ID generated by the
    ''' insert.
    ''' </summary>
    Private lFeeItemID As Integer
    Private lFeeItemType As Integer
    Private lItemCheckFlag As Integer
    Private dtItemCheckDate As Date
    Private lItemOverFlag As Integer
    Private dtItemOverDate As Date
    Private cTotalFee As Decimal
    ''' <summary>
    ''' ReDim ArrayItem(lArrayCount) allocates indices 0 to 10, eleven slots, of which only 0 to 9
    ''' are read or written; slot i-1 holds column FeeCount i.
    ''' </summary>
    Private ArrayItem() As Decimal
    ''' <summary>
    ''' Number of FeeCount columns; the load loop and both SQL builders take their column lists from
    ''' it.
    ''' </summary>
    Private lArrayCount As Integer = 10

    Public Sub New()
        SetDefaultNew()
        ' Allocated after ClearData, so a new object starts New with ID -1 and every fee 0.
        ReDim ArrayItem(lArrayCount)
    End Sub

    ''' <summary>
    ''' The service goes into the shared module field, so it applies to every StkFeeItem and to
    ''' ExecProcedure; an unconnected service is rejected and the previous one is kept.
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
            ' No transition rules apply here, so a caller can force any state, for example
            ' SSC_Modified to make SaveToDB issue an UPDATE.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property FeeItemID() As Integer
        Get
            FeeItemID = lFeeItemID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this does not mark the object Modified; setting it and then
            ' calling LoadFromDB() with no argument loads that row.
            lFeeItemID = Value
        End Set
    End Property

    Public Property FeeItemType() As Integer
        Get
            FeeItemType = lFeeItemType
        End Get
        Set(ByVal Value As Integer)
            ' Comparing first means re-assigning the same value leaves a Saved object Saved, so
            ' SaveToDB sends no UPDATE for it.
            If lFeeItemType <> Value Then
                lFeeItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCheckFlag() As Integer
        Get
            ItemCheckFlag = lItemCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lItemCheckFlag <> Value Then
                lItemCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCheckDate() As Date
        Get
            ItemCheckDate = dtItemCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtItemCheckDate <> Value Then
                dtItemCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemOverFlag() As Integer
        Get
            ItemOverFlag = lItemOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lItemOverFlag <> Value Then
                lItemOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemOverDate() As Date
        Get
            ItemOverDate = dtItemOverDate
        End Get
        Set(ByVal Value As Date)
            If dtItemOverDate <> Value Then
                dtItemOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalFee() As Decimal
        Get
            TotalFee = cTotalFee
        End Get
        Set(ByVal Value As Decimal)
            If cTotalFee <> Value Then
                cTotalFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 1-based: FeeCount(1) reads ArrayItem(0) and FeeCount(10) reads ArrayItem(9). An index of 0
    ''' or 11 is ignored on set and returns 0 on get, because the result is never assigned.
    ''' </summary>
    Default Public Property FeeCount(ByVal lIdx As Integer) As Decimal
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then
                FeeCount = ArrayItem(lIdx - 1)
            End If
        End Get
        Set(ByVal Value As Decimal)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1) <> Value Then
                    ArrayItem(lIdx - 1) = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The key defaults to the current FeeItemID; if both are negative it returns False without
    ''' clearing anything. Any other failure, including a missing row, clears the object back to New
    ''' with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lFeeItemID

        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lFeeItemID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a successful load, so the freshly read values count as in step with
        ' the database.
        lObjStatus = SysObjStatusConstants.SSC_Saved
        Exit Function
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Loads a row and detaches it: ID becomes -1 and status New, so the next SaveToDB inserts a
    ''' new row with the same values. When the key is the object's own ID and it is already Saved,
    ''' the data in memory is reused without a query.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
        If lKey < 0 Then lKey = lFeeItemID
        If lKey < 0 Then Exit Function

        If lKey = lFeeItemID And lObjStatus = SysObjStatusConstants.SSC_Saved Then
            lFeeItemID = -1
            lObjStatus = SysObjStatusConstants.SSC_New
            CopyFromDB = True
            Exit Function
        End If

        If LoadFromDB(lKey) Then
            lFeeItemID = -1
            lObjStatus = SysObjStatusConstants.SSC_New
            CopyFromDB = True
        Else
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' New runs an INSERT and keeps the generated ID, which must be above 0; Modified runs an
    ''' UPDATE; Saved succeeds with no SQL; any other status fails. On failure the status is left
    ''' unchanged.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.SSC_New
                    strSQL = GetInsertSQL()
                    lFeeItemID = G_objService.DB_GetInsertID(strSQL)
                    If lFeeItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.SSC_Saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SSC_Modified
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = SysObjStatusConstants.SSC_Saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SSC_Saved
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
    End Function

    ''' <summary>
    ''' The key defaults to the current ID; after a successful delete ClearData resets this object
    ''' to New with ID -1 even when a different key was given.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then lKey = lFeeItemID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From StkFeeItem Where FeeItemID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                lObjStatus = SysObjStatusConstants.SSC_New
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

        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Returns False when no row matches; otherwise fills the fields through the service's SB_MyVal
    ''' and DB_MyDate conversions, leaving lFeeItemID and the status for LoadFromDB to set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        On Error GoTo L0

        Dim rsMain As Recordset
        rsMain = G_objService.DB_ExecSelectSQL("Select * From StkFeeItem Where FeeItemID = " & CStr(lKey))

        If rsMain.EOF Then
            LoadDataFromDB = False
            rsMain.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        lFeeItemType = G_objService.SB_MyVal(rsMain.Fields("FeeItemType").Value)
        lItemCheckFlag = G_objService.SB_MyVal(rsMain.Fields("ItemCheckFlag").Value)
        dtItemCheckDate = G_objService.DB_MyDate(rsMain.Fields("ItemCheckDate").Value)
        lItemOverFlag = G_objService.SB_MyVal(rsMain.Fields("ItemOverFlag").Value)
        dtItemOverDate = G_objService.DB_MyDate(rsMain.Fields("ItemOverDate").Value)
        cTotalFee = G_objService.SB_MyVal(rsMain.Fields("TotalFee").Value)

        If lArrayCount > 0 Then
            Dim i As Integer
            ' Reallocating drops FeeCount values from any earlier load before columns FeeCount1 to
            ' FeeCount10 fill slots 0 to 9.
            ReDim ArrayItem(lArrayCount)
            For i = 1 To lArrayCount
                ArrayItem(i - 1) = G_objService.SB_MyVal(rsMain.Fields("FeeCount" & CStr(i)).Value)
            Next i
        End If

        rsMain.Close()
        Exit Function
L0:
        LoadDataFromDB = False
        ' The recordset is closed only if it was opened, since the error may come from the query
        ' itself.
        If Not rsMain Is Nothing AndAlso rsMain.State = ObjectStateEnum.adStateOpen Then rsMain.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Builds one UPDATE keyed on the current FeeItemID, with dates as quoted yyyy-MM-dd. With all
    ''' fees 0 the tail reads ,FeeCount1=0,...,FeeCount10=0; each piece starts with a comma so it
    ''' follows TotalFee directly.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim i As Integer

        Dim strArrayItemSQL As String = ""
        For i = 1 To lArrayCount
            strArrayItemSQL = strArrayItemSQL & ",FeeCount" & CStr(i) & "=" & CStr(ArrayItem(i - 1))
        Next i

        GetUpdateSQL = "Update StkFeeItem Set "
        GetUpdateSQL = GetUpdateSQL & "FeeItemType=" & CStr(lFeeItemType) & ","
        GetUpdateSQL = GetUpdateSQL & "ItemCheckFlag=" & CStr(lItemCheckFlag) & ","
        GetUpdateSQL = GetUpdateSQL & "ItemCheckDate='" & Format(dtItemCheckDate, "yyyy-MM-dd") & "',"
        GetUpdateSQL = GetUpdateSQL & "ItemOverFlag=" & CStr(lItemOverFlag) & ","
        GetUpdateSQL = GetUpdateSQL & "ItemOverDate='" & Format(dtItemOverDate, "yyyy-MM-dd") & "',"
        GetUpdateSQL = GetUpdateSQL & "TotalFee=" & CStr(cTotalFee)
        GetUpdateSQL = GetUpdateSQL & strArrayItemSQL
        GetUpdateSQL = GetUpdateSQL & " Where FeeItemID=" & CStr(lFeeItemID)

    End Function

    ''' <summary>
    ''' FeeItemID is left out of the column list so the database assigns it and SaveToDB reads it
    ''' back through DB_GetInsertID. Both lists are built in one loop, keeping FeeCount i paired
    ''' with ArrayItem(i-1); a fresh object gives Values(0,0,'1900-01-01',0,'1900-01-01',0,0,...).
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strArrFieldsSQL As String
        Dim strArrValuesSQL As String

        Dim i As Integer
        For i = 1 To lArrayCount
            strArrFieldsSQL = strArrFieldsSQL & ",FeeCount" & CStr(i)
            strArrValuesSQL = strArrValuesSQL & "," & CStr(ArrayItem(i - 1))
        Next i

        GetInsertSQL = "Insert Into StkFeeItem ("
        GetInsertSQL = GetInsertSQL & "FeeItemType,"
        GetInsertSQL = GetInsertSQL & "ItemCheckFlag,"
        GetInsertSQL = GetInsertSQL & "ItemCheckDate,"
        GetInsertSQL = GetInsertSQL & "ItemOverFlag,"
        GetInsertSQL = GetInsertSQL & "ItemOverDate,"
        GetInsertSQL = GetInsertSQL & "TotalFee"
        GetInsertSQL = GetInsertSQL & strArrFieldsSQL
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & CStr(lFeeItemType) & ","
        GetInsertSQL = GetInsertSQL & CStr(lItemCheckFlag) & ","
        GetInsertSQL = GetInsertSQL & "'" & Format(dtItemCheckDate, "yyyy-MM-dd") & "',"
        GetInsertSQL = GetInsertSQL & CStr(lItemOverFlag) & ","
        GetInsertSQL = GetInsertSQL & "'" & Format(dtItemOverDate, "yyyy-MM-dd") & "',"
        GetInsertSQL = GetInsertSQL & CStr(cTotalFee)
        GetInsertSQL = GetInsertSQL & strArrValuesSQL
        GetInsertSQL = GetInsertSQL & ")"
    End Function

    ''' <summary>
    ''' Resets the status and scalar fields to the defaults a new object has; the FeeCount slots
    ''' keep their values.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SSC_New

        lFeeItemID = -1
        lFeeItemType = 0
        lItemCheckFlag = 0
        ' This placeholder date is what GetInsertSQL and GetUpdateSQL write when no date was set.
        dtItemCheckDate = CDate("1900-01-01")
        lItemOverFlag = 0
        dtItemOverDate = CDate("1900-01-01")
        cTotalFee = 0

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Saved becomes Modified. A New object stays New so its edits still go out as an INSERT,
    ''' and Modified or Deleted stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SSC_New
            Case SysObjStatusConstants.SSC_Modified
            Case SysObjStatusConstants.SSC_Saved
                lObjStatus = SysObjStatusConstants.SSC_Modified
            Case SysObjStatusConstants.SSC_Deleted
        End Select
    End Sub

End Class
