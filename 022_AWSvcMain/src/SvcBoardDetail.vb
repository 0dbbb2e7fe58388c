Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

''' <summary>
''' Holds one SvcBoardDetail row, a shipping order on a board with piece count, weight, volume and
''' chargeable weight. It tracks in lObjStatus whether the next SaveToDB must insert, update or do
''' nothing, and every database call goes through g_objService, which SetService must set first.
''' </summary>
Public Class SvcBoardDetail
    Inherits SysBaseCargo
    ''' <summary>
    ''' sysNew leads SaveToDB to insert, sysChange to update, sysLoad to skip; anything else makes
    ''' SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Messages accumulate, each failure appending its text and the current error description.
    ''' </summary>
    Private strErrorMsg As String


    '************************************************************************
    '*                          Property                                    *
    '************************************************************************
    Private lBoardDetailID As Integer
    ''' <summary>
    ''' Link columns. ClearData sets both to -1, so a detail saved without assigning them inserts -1
    ''' into each.
    ''' </summary>
    Private lBoardID As Integer
    Private lOrderBillID As Integer
    Private strMBLCode As String
    Private strOrderBillCode As String
    Private lQtyCount As Integer
    ''' <summary>
    ''' Weight, volume and chargeable weight are Decimal. They go into the SQL unquoted, next to the
    ''' whole-number piece count.
    ''' </summary>
    Private cWTCount As System.Decimal
    Private cVolCount As System.Decimal
    Private cFeeWTCount As System.Decimal
    '***********************************************************************

    Public Sub New()

        ' Leaves the object blank with key -1 and status sysNew, ready to be filled and inserted.
        SetDefaultNew()

    End Sub
    ''' <summary>
    ''' The service is stored only when already connected; otherwise the previous g_objService stays
    ''' and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then

            g_objService = objSvc

            SetService = True

        Else

            SetService = False

        End If

    End Function

    '************************************************************************
    '*                          Property                                    *
    '************************************************************************

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)

            ' Writes the status without ChangeObjStatus, so callers can force an update with
            ' sysChange or an insert with sysNew.
            If lObjStatus <> Value Then lObjStatus = Value

        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String
        Get

            ErrorMessage = strErrorMsg

        End Get
    End Property


    ''' <summary>
    ''' Changing the key does not mark the record changed; a successful insert replaces it with the
    ''' new ID.
    ''' </summary>
    Public Property BoardDetailID() As Integer
        Get
            BoardDetailID = lBoardDetailID
        End Get
        Set(ByVal Value As Integer)

            lBoardDetailID = Value

        End Set
    End Property


    Public Property BoardID() As Integer
        Get
            BoardID = lBoardID
        End Get
        Set(ByVal Value As Integer)

            ' Only a real change calls ChangeObjStatus, so reassigning the loaded value keeps a
            ' sysLoad record clean.
            If lBoardID <> Value Then

                lBoardID = Value

                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)

            If lOrderBillID <> Value Then

                lOrderBillID = Value

                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property MBLCode() As String
        Get
            MBLCode = strMBLCode
        End Get
        Set(ByVal Value As String)

            If strMBLCode <> Value Then

                strMBLCode = Value

                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property OrderBillCode() As String
        Get
            OrderBillCode = strOrderBillCode
        End Get
        Set(ByVal Value As String)

            If strOrderBillCode <> Value Then

                strOrderBillCode = Value

                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property QtyCount() As Integer
        Get
            QtyCount = lQtyCount
        End Get
        Set(ByVal Value As Integer)

            If lQtyCount <> Value Then

                lQtyCount = Value

                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property WTCount() As System.Decimal
        Get
            WTCount = cWTCount
        End Get
        Set(ByVal Value As System.Decimal)

            ' Decimal comparison is by value, so setting 1.5 over a stored 1.50 counts as equal
            ' and does not mark the record changed.
            If cWTCount <> Value Then

                cWTCount = Value

                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property VolCount() As System.Decimal
        Get
            VolCount = cVolCount
        End Get
        Set(ByVal Value As System.Decimal)

            If cVolCount <> Value Then

                cVolCount = Value

                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property FeeWTCount() As System.Decimal
        Get
            FeeWTCount = cFeeWTCount
        End Get
        Set(ByVal Value As System.Decimal)

            If cFeeWTCount <> Value Then

                cFeeWTCount = Value

                ChangeObjStatus()

            End If

        End Set
    End Property

    '************************************************************************
    '*                          Method                                      *
    '************************************************************************

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        Dim bRtn As Boolean

        On Error GoTo ErrorHandle

        ' An omitted key falls back to lBoardDetailID. A fresh object still has -1, so it returns
        ' False with no message and no clearing.
        If (lKey < 0) Then lKey = lBoardDetailID
        If (lKey < 0) Then Return False

        bRtn = False

        If g_objService.DB_IsConnect Then

            If LoadDataFromDB(lKey) Then
                ' The key is taken only after LoadDataFromDB has filled every field.
                lBoardDetailID = lKey
                bRtn = True
            Else
                GoTo ErrorHandle
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Marks the fields as matching the database, so later edits become sysChange.
        lObjStatus = SysConst.SysObjStatusConstants.sysLoad

        LoadFromDB = bRtn
        Exit Function

ErrorHandle:
        ' A missing row or any error resets the whole object to blank sysNew, key -1, so no mix of
        ' old and new values remains.
        Call ClearData(False)

        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Produces an unsaved duplicate of a stored detail, so the next SaveToDB inserts it as
        ' another row.
        If (lKey < 0) Then lKey = lBoardDetailID

        If (lKey < 0) Then

            CopyFromDB = False

        ElseIf (lKey = lBoardDetailID And lObjStatus = SysConst.SysObjStatusConstants.sysLoad) Then

            ' The same row is already loaded and unchanged, so it is not read again. As on the
            ' reload path, the key becomes -1 and the status changes.
            lBoardDetailID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sysNew

            CopyFromDB = True

        ElseIf LoadFromDB(lKey) Then

            ' A different row was read, e.g. 12 while holding 30. Its values are kept, but the key
            ' becomes -1 so it no longer refers to row 12.
            lBoardDetailID = -1

            lObjStatus = SysConst.SysObjStatusConstants.sysNew

            CopyFromDB = True

        Else

            CopyFromDB = False
        End If

    End Function

    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo ErrorHandle

        If g_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.sysNew
                    'Insert
                    strSQL = GetInsertSQL()

                    ' The returned ID becomes the key at once. A value of zero or below is handled
                    ' as a failed insert, and the status stays sysNew.
                    lBoardDetailID = g_objService.DB_GetInsertID(strSQL, False)

                    If lBoardDetailID > 0 Then

                        lObjStatus = SysConst.SysObjStatusConstants.sysLoad

                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysConst.SysObjStatusConstants.sysChange
                    'Update
                    strSQL = GetUpdateSQL()

                    ' The update is aimed at lBoardDetailID, so a valid key is needed. Success
                    ' returns the status to sysLoad.
                    If g_objService.DB_ExecUpdateSQL(strSQL, False) Then

                        lObjStatus = SysConst.SysObjStatusConstants.sysLoad

                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If

                ' Unchanged since the last load or save, so no SQL is sent and True is returned.
                Case SysConst.SysObjStatusConstants.sysLoad

                    SaveToDB = True

                ' Covers sysDelete and any value forced through ObjStatus.
                Case Else
                    strErrorMsg = "当前对象状态错误!"

                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim bRtn As Boolean

        On Error GoTo ErrorHandle

        ' Falls back to the held key. With none, the call ends with a message and leaves the
        ' fields untouched.
        If (lKey < 0) Then lKey = lBoardDetailID
        If (lKey < 0) Then
            Delete = False

            strErrorMsg = "请输入编号!"

            Exit Function
        End If

        bRtn = False

        If g_objService.DB_IsConnect Then
            ' The key may name any row, not only the one held here.
            strSQL = "Delete From SvcBoardDetail Where BoardDetailID= " & lKey
            If g_objService.DB_ExecUpdateSQL(strSQL, False) Then

                lObjStatus = SysConst.SysObjStatusConstants.sysNew

                bRtn = True
            Else
                strErrorMsg = "删除数据错误!"

                GoTo ErrorHandle
            End If

            bRtn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Any successful delete, whichever key it used, empties this object and returns it to
        ' sysNew with key -1.
        Call ClearData(False)

        Delete = bRtn
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsSQL As Recordset

        On Error GoTo ErrorHandle


        ' No matching row gives False with no message, and LoadFromDB then clears the object.
        rsSQL = g_objService.DB_ExecSelectSQL("Select * From SvcBoardDetail Where BoardDetailID = " & lKey, False)
        With rsSQL
            If .EOF Then
                LoadDataFromDB = False

                .Close()

                Exit Function
            Else
                LoadDataFromDB = True
            End If

            ' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim. With
            ' Option Strict Off the results are narrowed to Integer and Decimal implicitly at run
            ' time.
            lBoardID = g_objService.SB_MyVal(.Fields("BoardID").Value)
            lOrderBillID = g_objService.SB_MyVal(.Fields("OrderBillID").Value)
            strMBLCode = g_objService.SB_MyTrim(.Fields("MBLCode").Value)
            strOrderBillCode = g_objService.SB_MyTrim(.Fields("OrderBillCode").Value)
            lQtyCount = g_objService.SB_MyVal(.Fields("QtyCount").Value)
            cWTCount = g_objService.SB_MyVal(.Fields("WTCount").Value)
            cVolCount = g_objService.SB_MyVal(.Fields("VolCount").Value)
            cFeeWTCount = g_objService.SB_MyVal(.Fields("FeeWTCount").Value)

        End With
        rsSQL.Close()
        Exit Function
ErrorHandle:

        strErrorMsg = strErrorMsg & ErrorToString()

        LoadDataFromDB = False

        If Not rsSQL Is Nothing AndAlso rsSQL.State = ObjectStateEnum.adStateOpen Then rsSQL.Close()

    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcBoardDetail Set "

        ' Every column is rewritten. Numbers go in unquoted; the two codes are quoted and passed
        ' through SB_FormatSQLString.
        strSQL = strSQL & "BoardID=" & lBoardID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "MBLCode='" & g_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "OrderBillCode='" & g_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strSQL = strSQL & "QtyCount=" & lQtyCount & ","
        strSQL = strSQL & "WTCount=" & cWTCount & ","
        strSQL = strSQL & "VolCount=" & cVolCount & ","
        strSQL = strSQL & "FeeWTCount=" & cFeeWTCount & ""


        ' Targets the in-memory key; with -1 no row would match.
        strSQL = strSQL & " Where BoardDetailID=" & lBoardDetailID

        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and value list must keep the same order, and match GetUpdateSQL and
        ' LoadDataFromDB. BoardDetailID is left out because the insert returns it.
        strSQL = "Insert Into SvcBoardDetail ("

        strSQL = strSQL & "BoardID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "MBLCode,"
        strSQL = strSQL & "OrderBillCode,"
        strSQL = strSQL & "QtyCount,"
        strSQL = strSQL & "WTCount,"
        strSQL = strSQL & "VolCount,"
        strSQL = strSQL & "FeeWTCount"


        strSQL = strSQL & ") Values("

        strSQL = strSQL & lBoardID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strSQL = strSQL & lQtyCount & ","
        strSQL = strSQL & cWTCount & ","
        strSQL = strSQL & cVolCount & ","
        strSQL = strSQL & cFeeWTCount & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Gives the constructor's defaults; also run after failed loads and successful deletes.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.sysNew

        lBoardDetailID = -1

        ' Link IDs reset to -1, while the counts below reset to zero.
        lBoardID = -1

        lOrderBillID = -1

        strMBLCode = ""

        strOrderBillCode = ""

        lQtyCount = 0

        cWTCount = 0

        cVolCount = 0

        cFeeWTCount = 0

    End Sub

    Private Sub SetDefaultNew()

        Call ClearData(False)

    End Sub

    ''' <summary>
    ''' Only sysLoad becomes sysChange. A new record stays sysNew so it is still inserted, and
    ''' sysChange and sysDelete stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus

            Case SysConst.SysObjStatusConstants.sysNew

            Case SysConst.SysObjStatusConstants.sysChange

            Case SysConst.SysObjStatusConstants.sysLoad

                lObjStatus = SysConst.SysObjStatusConstants.sysChange

            Case SysConst.SysObjStatusConstants.sysDelete

        End Select

    End Sub

End Class
