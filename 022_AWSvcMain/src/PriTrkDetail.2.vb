' Maps one row of the PriTrkDetail table to an object that tracks whether it is new, changed or
' saved. Callers attach a connected service with SetService. They then read with LoadFromDB or
' CopyFromDB, edit through the property setters, write with SaveToDB and remove with Delete.
' Setters route through ChangeObjStatus, and SaveToDB picks INSERT or UPDATE from the resulting
' status. A new row may first get a PriTrkFeeOP row whose ID it stores, and Delete removes a
' linked fee row in the same batch as the detail row.
Option Strict Off
Option Explicit On
Imports System.data.sqldbtype
Imports ADODB

Public Class PriTrkDetail
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, ToModify updates and Saved does no database work, while any
    ''' other value makes the save fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Messages are only ever appended and never cleared, so text from earlier failures stays in
    ''' front of newer text.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1 means no row; LoadFromDB, CopyFromDB and Delete fall back to this ID when they
    ''' are called without a key.
    ''' </summary>
    Private lPriTrkDetailID As Integer
    Private lPriTrkMainID As Integer
    ''' <summary>
    ''' Link to a PriTrkFeeOP row; Delete removes that row too only when this is above 0 after the
    ''' row is read.
    ''' </summary>
    Private lPriTrkFeeOPID As Integer
    Private lPriTrkDetailType As Integer
    Private strDtlProvinceNo As String
    Private strDtlCityNo As String
    Private strDtlAreaNo As String
    Private strDtlAddr As String
    Private strPriTrkDetailNote As String

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; otherwise G_objService is left as
    ''' it was and False is returned. Every database method here goes through G_objService, so this
    ''' call has to succeed before them.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' This setter bypasses ChangeObjStatus, so a caller can force any state, including one that
    ''' SaveToDB rejects.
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
    ''' Unlike the other setters, this one leaves the status alone, so changing the ID of a saved
    ''' object does not by itself make SaveToDB write anything.
    ''' </summary>
    Public Property PriTrkDetailID() As Integer
        Get
            PriTrkDetailID = lPriTrkDetailID
        End Get

        Set(ByVal Value As Integer)
            lPriTrkDetailID = Value
        End Set
    End Property

    ''' <summary>
    ''' This setter and the ones after it act only on a real change and then call ChangeObjStatus,
    ''' which turns Saved into ToModify and leaves New as New, so a new object still inserts.
    ''' </summary>
    Public Property PriTrkMainID() As Integer
        Get
            PriTrkMainID = lPriTrkMainID
        End Get

        Set(ByVal Value As Integer)
            If lPriTrkMainID <> Value Then
                lPriTrkMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriTrkFeeOPID() As Integer
        Get
            PriTrkFeeOPID = lPriTrkFeeOPID
        End Get

        Set(ByVal Value As Integer)
            If lPriTrkFeeOPID <> Value Then
                lPriTrkFeeOPID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriTrkDetailType() As Integer
        Get
            PriTrkDetailType = lPriTrkDetailType
        End Get

        Set(ByVal Value As Integer)
            If lPriTrkDetailType <> Value Then
                lPriTrkDetailType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlProvinceNo() As String
        Get
            DtlProvinceNo = strDtlProvinceNo
        End Get

        Set(ByVal Value As String)
            If strDtlProvinceNo <> Value Then
                strDtlProvinceNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlCityNo() As String
        Get
            DtlCityNo = strDtlCityNo
        End Get

        Set(ByVal Value As String)
            If strDtlCityNo <> Value Then
                strDtlCityNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlAreaNo() As String
        Get
            DtlAreaNo = strDtlAreaNo
        End Get

        Set(ByVal Value As String)
            If strDtlAreaNo <> Value Then
                strDtlAreaNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlAddr() As String
        Get
            DtlAddr = strDtlAddr
        End Get

        Set(ByVal Value As String)
            If strDtlAddr <> Value Then
                strDtlAddr = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriTrkDetailNote() As String
        Get
            PriTrkDetailNote = strPriTrkDetailNote
        End Get

        Set(ByVal Value As String)
            If strPriTrkDetailNote <> Value Then
                strPriTrkDetailNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row into the fields and marks the object Saved. A negative key falls back to the
    ''' current ID, and if that is also negative nothing is read. A missing row or any runtime error
    ''' sends control to L1, where ClearData resets the object to a blank New one before False is
    ''' returned, so a failed load never leaves a mix of old and new values.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim bResult As Boolean

        If lKey < 0 Then lKey = lPriTrkDetailID

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        bResult = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lPriTrkDetailID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusSaved
        LoadFromDB = bResult
        Exit Function

L1:
        Call ClearData()
        ' ErrorToString adds the text for the current Err state after any message already set in
        ' this method.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Loads a row as a template for a new one: the data fields stay, but the ID becomes -1 and the
    ''' status New, so SaveToDB inserts a fresh row instead of updating the source.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lPriTrkDetailID

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' The same row is already loaded and unchanged, so no reload is done. The ID drops to -1
        ' as on the reload path, which lets SaveToDB create a fee entry for the copy.
        If lKey = lPriTrkDetailID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusSaved Then
            lPriTrkDetailID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew
            CopyFromDB = True
            Exit Function
        End If

        ' When this load fails, LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) Then
            lPriTrkDetailID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew
            CopyFromDB = True
            Exit Function
        Else
            CopyFromDB = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Writes the object according to its status. For New, the row is inserted and the ID the
    ''' service returns becomes PriTrkDetailID, with 0 or less counting as failure. For ToModify, an
    ''' UPDATE keyed on PriTrkDetailID runs. Saved returns True without touching the database.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo L1

        Dim bResult As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew
                    ' Before the insert, a fee row is created when system value 21101 reads as 1,
                    ' and its new ID is stored so the insert links to it. If that save fails, the
                    ' insert still runs with the previous fee ID. When the value is not 1, a
                    ' copied object keeps the fee ID it was loaded with.
                    If lPriTrkDetailID < 1 Then
                        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21101)) = 1 Then
                            Dim objFeeOP As New PriTrkFeeOP
                            objFeeOP.SetService(G_objService)
                            If objFeeOP.SaveToDB Then lPriTrkFeeOPID = objFeeOP.PriTrkFeeOPID
                        End If
                    End If

                    ' GetInsertSQL reads lPriTrkFeeOPID, so it has to run after the fee step
                    ' above.
                    strSQL = GetInsertSQL()

                    lPriTrkDetailID = G_objService.DB_GetInsertID(strSQL)

                    If lPriTrkDetailID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusSaved
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.lObjStatusToModify

                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusSaved
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.lObjStatusSaved
                    bResult = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        SaveToDB = bResult
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Deletes a row by key, or the current row when no key is given, and then clears the object. A
    ''' negative key fails at once with a message asking for a number.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim bResult As Boolean
        Dim strSQL As String

        If lKey < 0 Then lKey = lPriTrkDetailID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bResult = False
        If G_objService.DB_IsConnect Then

            ' Reads the row only to pick up its fee link. Unlike LoadFromDB, this does not clear
            ' fields when the row is missing; no fee row is deleted then.
            Dim bFound As Boolean
            bFound = LoadDataFromDB(lKey)

            ' Both statements go to the service as one text joined by a line break. For a row
            ' linked to fee 5, the detail delete is followed by 'Delete From PriTrkFeeOP Where
            ' PriTrkFeeOPID= 5'.
            strSQL = "Delete From PriTrkDetail Where PriTrkDetailID= " & lKey
            If bFound And lPriTrkFeeOPID > 0 Then
                strSQL = strSQL & vbCrLf & "Delete From PriTrkFeeOP Where PriTrkFeeOPID= " & lPriTrkFeeOPID
            End If
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bResult = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success; this resets the ID to -1 and all fields, so the object can be
        ' reused as a new one.
        Call ClearData()

        Delete = bResult
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function


    End Function

    ''' <summary>
    ''' Fills the data fields from the row with the given key but sets neither the ID nor the
    ''' status, which the callers do. When no row matches, it returns False with the fields
    ''' unchanged. On an error the message is appended and the recordset is closed if it is still
    ''' open.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsSvcData As ADODB.Recordset
        Dim bResult As Boolean

        rsSvcData = G_objService.DB_ExecSelectSQL("Select * From PriTrkDetail Where PriTrkDetailID = " & lKey)

        If rsSvcData.EOF Then
            bResult = False
            rsSvcData.Close()
            Exit Function
        Else
            bResult = True
        End If

        lPriTrkMainID = G_objService.SB_MyVal(rsSvcData.Fields("PriTrkMainID").Value)

        lPriTrkFeeOPID = G_objService.SB_MyVal(rsSvcData.Fields("PriTrkFeeOPID").Value)
        lPriTrkDetailType = G_objService.SB_MyVal(rsSvcData.Fields("PriTrkDetailType").Value)
        strDtlProvinceNo = G_objService.SB_MyTrim(rsSvcData.Fields("DtlProvinceNo").Value)
        strDtlCityNo = G_objService.SB_MyTrim(rsSvcData.Fields("DtlCityNo").Value)
        strDtlAreaNo = G_objService.SB_MyTrim(rsSvcData.Fields("DtlAreaNo").Value)
        strDtlAddr = G_objService.SB_MyTrim(rsSvcData.Fields("DtlAddr").Value)
        strPriTrkDetailNote = G_objService.SB_MyTrim(rsSvcData.Fields("PriTrkDetailNote").Value)
        rsSvcData.Close()
        LoadDataFromDB = bResult
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsSvcData Is Nothing AndAlso rsSvcData.State <> ObjectStateEnum.adStateClosed Then rsSvcData.Close()
        LoadDataFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Builds an UPDATE of every data column keyed on PriTrkDetailID. Numbers go in bare, and
    ''' strings go through SB_FormatSQLString inside single quotes; for main ID 12 the text starts
    ''' 'Update PriTrkDetail Set PriTrkMainID=12,'.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update PriTrkDetail Set "

        strSQL = strSQL & "PriTrkMainID=" & lPriTrkMainID & ","

        strSQL = strSQL & "PriTrkFeeOPID=" & lPriTrkFeeOPID & ","
        strSQL = strSQL & "PriTrkDetailType=" & lPriTrkDetailType & ","
        strSQL = strSQL & "DtlProvinceNo='" & G_objService.SB_FormatSQLString(strDtlProvinceNo) & "',"
        strSQL = strSQL & "DtlCityNo='" & G_objService.SB_FormatSQLString(strDtlCityNo) & "',"
        strSQL = strSQL & "DtlAreaNo='" & G_objService.SB_FormatSQLString(strDtlAreaNo) & "',"
        strSQL = strSQL & "DtlAddr='" & G_objService.SB_FormatSQLString(strDtlAddr) & "',"
        strSQL = strSQL & "PriTrkDetailNote='" & G_objService.SB_FormatSQLString(strPriTrkDetailNote) & "'"

        strSQL = strSQL & " Where PriTrkDetailID=" & lPriTrkDetailID

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' The column list and the value list are paired by position and must stay in the same order.
    ''' The ID column is left out because DB_GetInsertID returns it.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into PriTrkDetail ("

        strSQL = strSQL & "PriTrkMainID,"

        strSQL = strSQL & "PriTrkFeeOPID,"
        strSQL = strSQL & "PriTrkDetailType,"
        strSQL = strSQL & "DtlProvinceNo,"
        strSQL = strSQL & "DtlCityNo,"
        strSQL = strSQL & "DtlAreaNo,"
        strSQL = strSQL & "DtlAddr,"
        strSQL = strSQL & "PriTrkDetailNote"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & lPriTrkMainID & ","

        strSQL = strSQL & lPriTrkFeeOPID & ","
        strSQL = strSQL & lPriTrkDetailType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlAddr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriTrkDetailNote) & "'"

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets to a blank New object: IDs become -1, the type 0 and every string empty. LoadFromDB,
    ''' Delete and the constructor all rely on this.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew
        lPriTrkDetailID = -1
        lPriTrkMainID = -1

        lPriTrkFeeOPID = -1
        lPriTrkDetailType = 0
        strDtlProvinceNo = ""
        strDtlCityNo = ""
        strDtlAreaNo = ""
        strDtlAddr = ""
        strPriTrkDetailNote = ""

    End Sub

    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only Saved moves, to ToModify. New, ToModify and ToDelete stay as they are, so an unsaved
    ''' object keeps inserting and a pending delete state is not overwritten.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.lObjStatusToModify
            Case CalvoBex.SysConst.SysObjStatusConstants.lObjStatusSaved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusToModify
            Case CalvoBex.SysConst.SysObjStatusConstants.lObjStatusToDelete
        End Select
    End Sub

End Class
