Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Holds one row of the PriTrkTrans table together with four child objects that it owns, and uses
''' lObjStatus to decide whether the next save inserts, updates or writes nothing.
''' </summary>
Public Class PriTrkTrans

    Inherits SysBaseCargo


    ''' <summary>
    ''' ClearData and a failed load leave this at 0, and a successful load or save sets it to 1.
    ''' Changing a field while it is 1 moves it to 2. SaveToDB inserts on 0, updates on 2 and writes
    ''' nothing on 1.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' Load, save and delete append to this text rather than replace it, so it can hold messages
    ''' from several failed calls.
    ''' </summary>
    Private strErrorMsg As String

    Dim lPriTrkTransID As Integer
    Dim lPriTrkTransType As Integer
    Dim lPriTrkMainID As Integer
    Dim lPriTrkDetailID As Integer
    Dim strLinerNo As String
    Dim cDistanceCount As Decimal
    Dim cUseOilCount As Decimal

    ''' <summary>
    ''' The four child objects are created with the instance and need SetService before any of their
    ''' own database work.
    ''' </summary>
    Dim oTrkMain As New PriTrkMain
    Dim oTrkDetail As New PriTrkDetail

    Dim oTrkMainFee As New PriTrkFeeOP
    Dim oTrkDetailFee As New PriTrkFeeOP

    Public Sub New()

        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Passes the shared service to this object and to all four children, but only when it reports
    ''' an open connection; otherwise returns False and keeps the previous service. LoadFromDB,
    ''' SaveToDB and Delete read G_objService directly, so this must be called before them.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc

            oTrkMain.SetService(G_objService)
            oTrkDetail.SetService(G_objService)

            oTrkMainFee.SetService(G_objService)
            oTrkDetailFee.SetService(G_objService)

            SetService = True

            Exit Function
        End If

        SetService = False


    End Function
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigns the code without calling ChangeObjStatus, so a caller can force any state,
            ' including one that SaveToDB refuses.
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


    Public Property PriTrkTransID() As Integer
        Get
            PriTrkTransID = lPriTrkTransID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data setters, this one does not mark the object changed, so setting the
            ' key alone never makes SaveToDB update.
            lPriTrkTransID = Value
        End Set
    End Property
    Public Property PriTrkTransType() As Integer
        Get
            PriTrkTransType = lPriTrkTransType
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter marks the object changed only when the value really differs; for
            ' example, setting DistanceCount from 12 to 12 leaves a loaded object at status 1.
            If lPriTrkTransType <> Value Then
                lPriTrkTransType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriTrkMainID() As Integer
        Get
            PriTrkMainID = lPriTrkMainID
        End Get
        Set(ByVal Value As Integer)
            If lPriTrkMainID <> Value Then
                lPriTrkMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriTrkDetailID() As Integer
        Get
            PriTrkDetailID = lPriTrkDetailID
        End Get
        Set(ByVal Value As Integer)
            If lPriTrkDetailID <> Value Then
                lPriTrkDetailID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo <> Value Then
                strLinerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DistanceCount() As Decimal
        Get
            DistanceCount = cDistanceCount
        End Get
        Set(ByVal Value As Decimal)
            If cDistanceCount <> Value Then
                cDistanceCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UseOilCount() As Decimal
        Get
            UseOilCount = cUseOilCount
        End Get
        Set(ByVal Value As Decimal)
            If cUseOilCount <> Value Then
                cUseOilCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Returns the same child instance this object loads, saves and deletes, so callers work on the
    ''' live child.
    ''' </summary>
    Public ReadOnly Property Obj_TrkMain() As PriTrkMain
        Get
            Obj_TrkMain = oTrkMain
        End Get
    End Property

    Public ReadOnly Property Obj_TrkDetail() As PriTrkDetail
        Get
            Obj_TrkDetail = oTrkDetail
        End Get
    End Property

    Public ReadOnly Property Obj_TrkMainFee() As PriTrkFeeOP
        Get
            Obj_TrkMainFee = oTrkMainFee
        End Get
    End Property

    Public ReadOnly Property Obj_TrkDetailFee() As PriTrkFeeOP
        Get
            Obj_TrkDetailFee = oTrkDetailFee
        End Get
    End Property

    ''' <summary>
    ''' A missing or negative key falls back to the current ID. ClearData sets that ID to -1, so a
    ''' fresh object must be given a key.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        On Error GoTo L1

        If lKey < 0 Then
            lKey = lPriTrkTransID

        End If

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If


        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' The trip row is read first because it supplies the main and detail IDs. Those two
            ' children must load before the fee objects, whose IDs come from the children's
            ' PriTrkFeeOPID.
            If LoadDataFromDB(lKey) = True Then

                oTrkMain.LoadFromDB(lPriTrkMainID)
                oTrkDetail.LoadFromDB(lPriTrkDetailID)

                oTrkMainFee.LoadFromDB(oTrkMain.PriTrkFeeOPID)
                oTrkDetailFee.LoadFromDB(oTrkDetail.PriTrkFeeOPID)

                lPriTrkTransID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Status 1 marks an unchanged loaded record, so a later setter change moves it to 2 and
        ' SaveToDB issues an update.
        lObjStatus = 1

        Exit Function

L1:
        ' Any failure here, including a missing row, resets this object and its children to
        ' defaults before False is returned.
        ClearData()

        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function
    ''' <summary>
    ''' Prepares the object so that the next SaveToDB inserts a new record holding the loaded
    ''' values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lPriTrkTransID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' When that record is already loaded and unchanged, no reread is done and the ID drops to
        ' -1. Setting this object and every child to status 0 sends the next save down the insert
        ' path, which sets the newly returned ID.
        If lKey = lPriTrkTransID And lObjStatus = 1 Then

            lPriTrkTransID = -1
            lObjStatus = 0
            oTrkMain.ObjStatus = 0
            oTrkDetail.ObjStatus = 0

            oTrkMainFee.ObjStatus = 0
            oTrkDetailFee.ObjStatus = 0

            CopyFromDB = True
        Else
            If LoadFromDB(lKey) = True Then
                ' After a fresh load the ID drops to -1, so the object no longer points at the
                ' source row.
                lPriTrkTransID = -1
                lObjStatus = 0
                oTrkMain.ObjStatus = 0
                oTrkDetail.ObjStatus = 0
                oTrkMainFee.ObjStatus = 0
                oTrkDetailFee.ObjStatus = 0
                CopyFromDB = True
            Else
                CopyFromDB = False
                Exit Function
            End If
        End If

        CopyFromDB = True

    End Function
    ''' <summary>
    ''' Returns True when the record was written or needed no write; on any failure it appends to
    ''' ErrorMessage and returns False.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo L1


        If G_objService.DB_IsConnect = True Then

            Select Case lObjStatus

                Case 0


                    ' On the insert path the order matters. The main fee is saved first so its ID
                    ' can go on the main record. The main record is saved to get its ID, and the
                    ' detail then receives both the main ID and that fee ID.
                    If oTrkMainFee.SaveToDB Then
                        oTrkMain.PriTrkFeeOPID = oTrkMainFee.PriTrkFeeOPID
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                    If oTrkMain.SaveToDB Then
                        lPriTrkMainID = oTrkMain.PriTrkMainID
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                    oTrkDetail.PriTrkMainID = lPriTrkMainID
                    oTrkDetail.PriTrkFeeOPID = oTrkMain.PriTrkFeeOPID

                    If oTrkDetail.SaveToDB Then

                        lPriTrkDetailID = oTrkDetail.PriTrkDetailID

                        ' Once the detail has an ID, the main fee is linked back to the main and
                        ' detail records and saved a second time.
                        oTrkMainFee.PriTrkMainID = lPriTrkMainID
                        oTrkMainFee.PriTrkDetailID = oTrkDetail.PriTrkDetailID

                        If oTrkMainFee.SaveToDB Then

                        Else
                            strErrorMsg = "新增数据错误!"
                            GoTo L1
                        End If

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                    Dim strSQL As String
                    ' The trip row is inserted last so that it carries the main and detail IDs
                    ' gathered above. The value DB_GetInsertID returns becomes the new key, and
                    ' only a positive value counts as success.
                    strSQL = GetInsertSQL()

                    lPriTrkTransID = G_objService.DB_GetInsertID(strSQL, False)

                    If lPriTrkTransID > 0 Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case 2

                    Dim strSQL As String
                    ' This path rewrites only the trip row, keyed by the current PriTrkTransID.
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then

                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case 1
                    SaveToDB = True
                ' Any other code, such as 3, is refused with a status message.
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
    ''' Uses the same key fallback as LoadFromDB; a negative key sets a message and returns False.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lPriTrkTransID
        End If

        If lKey < 0 Then strErrorMsg = "请输入编号!" : Delete = False : Exit Function

        Delete = False


        ' The row is read first to fetch its main and detail IDs for the child deletes. A missing
        ' row ends here with the same message as a missing connection.
        If G_objService.DB_IsConnect = True And LoadDataFromDB(lKey) = True Then

            Dim strSQL As String = "Delete From PriTrkTrans Where PriTrkTransID= " & CStr(lKey)

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then

                ' The trip row is removed first, then the main and detail records by the IDs just
                ' read.
                oTrkMain.Delete(lPriTrkMainID)
                oTrkDetail.Delete(lPriTrkDetailID)

                lObjStatus = 0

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

        ' After a successful delete, the object and its children are reset, leaving the ID at -1.
        ClearData()

        Exit Function

L1:

        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function


    ''' <summary>
    ''' Reads one PriTrkTrans row straight into the fields, bypassing the setters, so the status is
    ''' not changed here. It returns False without a message when no row matches.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        With G_objService.DB_ExecSelectSQL("Select * From PriTrkTrans Where PriTrkTransID = " & CStr(lKey), False)

            If .EOF = True Then
                LoadDataFromDB = False
                Exit Function
            End If
            LoadDataFromDB = True

            ' Each column passes through SB_MyVal or SB_MyTrim before it is stored.
            lPriTrkTransType = CInt(G_objService.SB_MyVal(.Fields("PriTrkTransType").Value))

            lPriTrkMainID = CInt(G_objService.SB_MyVal(.Fields("PriTrkMainID").Value))

            lPriTrkDetailID = CInt(G_objService.SB_MyVal(.Fields("PriTrkDetailID").Value))

            strLinerNo = G_objService.SB_MyTrim(.Fields("LinerNo").Value)

            cDistanceCount = G_objService.SB_MyVal(.Fields("DistanceCount").Value)

            cUseOilCount = G_objService.SB_MyVal(.Fields("UseOilCount").Value)

        End With

        Exit Function

L0:

        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False

    End Function

    ''' <summary>
    ''' Builds the update from all six data fields. For type 1, main 5, detail 7, distance 12.5, oil
    ''' 3 and ID 9, the numeric parts read PriTrkTransType=1,PriTrkMainID=5,PriTrkDetailID=7, then
    ''' DistanceCount=12.5,UseOilCount=3 Where PriTrkTransID=9.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update PriTrkTrans Set "
        strSQL = strSQL & "PriTrkTransType=" & CStr(lPriTrkTransType) & ","
        strSQL = strSQL & "PriTrkMainID=" & CStr(lPriTrkMainID) & ","
        strSQL = strSQL & "PriTrkDetailID=" & CStr(lPriTrkDetailID) & ","
        ' LinerNo is the only text column, so it alone is quoted and passed through
        ' SB_FormatSQLString.
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "DistanceCount=" & CStr(cDistanceCount) & ","
        strSQL = strSQL & "UseOilCount=" & CStr(cUseOilCount) & ""

        strSQL = strSQL & " Where PriTrkTransID=" & CStr(lPriTrkTransID)

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. PriTrkTransID is left out
    ''' because its value is read back through DB_GetInsertID.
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
        strSQL = strSQL & CStr(lPriTrkTransType) & ","
        strSQL = strSQL & CStr(lPriTrkMainID) & ","
        strSQL = strSQL & CStr(lPriTrkDetailID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & CStr(cDistanceCount) & ","
        strSQL = strSQL & CStr(cUseOilCount) & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every field and child to new-record defaults: IDs become -1, counts 0 and status 0,
    ''' so a following SaveToDB inserts.
    ''' </summary>
    Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = 0

        lPriTrkTransID = -1
        lPriTrkTransType = 0
        lPriTrkMainID = -1
        lPriTrkDetailID = -1
        strLinerNo = ""
        cDistanceCount = 0
        cUseOilCount = 0
        oTrkMain.ClearData()
        oTrkDetail.ClearData()
        oTrkMainFee.ClearData()
        oTrkDetailFee.ClearData()

    End Sub

    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    ''' <summary>
    ''' Only status 1 moves to 2. A status of 0 stays 0, so a new record still inserts, and 2 and 3
    ''' are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus

            Case 0

            Case 2

            Case 1
                lObjStatus = 2

            Case 3

        End Select

    End Sub

End Class
