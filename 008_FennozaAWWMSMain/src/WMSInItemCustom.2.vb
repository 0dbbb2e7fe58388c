' Maps one row of the WMSInItemCustom table onto an in-memory object and keeps it in step with the
' database through the shared G_objService connection. Property setters move the status from
' Loaded to Modified, and SaveToDB picks insert, update or nothing from that status. A caller
' therefore sets the service, loads or clears, edits, then saves. LoadFromDB, CopyFromDB and
' Delete fall back to the current key when none is given, and ClearData puts the row fields back
' to their new-object defaults. A second group of public functions reads and updates the related
' WMSInItem and MTMaterial rows to check and book customs quantities for an inbound item, with
' Option Strict Off letting recordset values and date text convert implicitly.
Option Strict Off
Option Explicit On

''' <summary>
''' Each instance holds one WMSInItemCustom row; the key stays -1 until the row has been loaded from
''' or inserted into the database.
''' </summary>
Public Class WMSInItemCustom
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Modified updates, Loaded does nothing, and any other value is
    ''' refused as an error. Setters move Loaded to Modified through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
    ''' <summary>
    ''' Not reset by ClearData, and the error handlers append to it, so text from an earlier failure
    ''' can remain in front of a new message.
    ''' </summary>
    Private strErrorMsg As String = ""
    ''' <summary>
    ''' Primary key; -1 after ClearData, filled by LoadFromDB from its key or by SaveToDB from the
    ''' insert ID.
    ''' </summary>
    Private lInItemCustomID As Integer
    Private lInItemID As Integer
    Private cCustomQty As Decimal
    Private strCustomNo As String
    Private strCustomCode As String
    Private lCustomType As Integer
    Private lCustomFlag As Integer
    Private strCustomPsn As String
    Private dtCustomDate As Date
    Private strCustomNote As String
    Private strClearanceNo As String
    Private strClearanceCode As String
    Private lClearanceLow As Integer
    Private lClearanceType As Integer
    Private lClearanceFlag As Integer
    Private strClearancePsn As String
    Private dtClearanceDate As Date
    Private strClearanceNote As String
    ''' <summary>
    ''' Like lInItemID, these link IDs reset to -1 in ClearData, while quantities, types and flags
    ''' reset to 0.
    ''' </summary>
    Private lInPreItemID As Integer
    Private lOutPreItemID As Integer
    Private lPalletDtlID As Integer
    Private lOrderBillID As Integer
    Private lCusOut1ID As Integer
    Private lCusOut2ID As Integer
    Private lCusOut3ID As Integer
    Private lMortgageID As Integer
    Private lMortReleaseID As Integer

    ' Vars to chk if object cargo related attribute changed
    Private bContentChange As Boolean = False


#Region "Class Functions : Object Stadard Interface"

    ''' <summary>
    ''' Every instance starts cleared, with ID -1 and status New, so a SaveToDB on an untouched
    ''' object takes the insert branch.
    ''' </summary>
    Public Sub New()

        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Must succeed before any database method, since all of them go through G_objService. A
    ''' disconnected service is refused and G_objService keeps its previous value.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Lets a caller force a status directly, for example Modified to make SaveToDB issue
            ' an UPDATE without changing a field.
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
    ''' Unlike the data setters, this does not call ChangeObjStatus, so changing only the key leaves
    ''' the status alone while a later UPDATE targets the new key.
    ''' </summary>
    Public Property InItemCustomID() As Integer
        Get
            InItemCustomID = lInItemCustomID
        End Get
        Set(ByVal Value As Integer)
            lInItemCustomID = Value
        End Set
    End Property

    Public Property InItemID() As Integer
        Get
            InItemID = lInItemID
        End Get
        Set(ByVal Value As Integer)
            ' Assigns and marks Modified only when the value differs, as do the setters below, so
            ' re-assigning the same value keeps a Loaded object Loaded.
            If lInItemID <> Value Then
                lInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomQty() As Decimal
        Get
            CustomQty = cCustomQty
        End Get
        Set(ByVal Value As Decimal)
            If cCustomQty <> Value Then
                cCustomQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomNo() As String
        Get
            CustomNo = strCustomNo
        End Get
        Set(ByVal Value As String)
            If strCustomNo <> Value Then
                strCustomNo = Value
                ChangeObjStatus()
                ' CustomNo and CustomCode also raise bContentChange; the other setters only change
                ' the status.
                bContentChange = True
            End If
        End Set
    End Property

    Public Property CustomCode() As String
        Get
            CustomCode = strCustomCode
        End Get
        Set(ByVal Value As String)
            If strCustomCode <> Value Then
                strCustomCode = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property CustomType() As Integer
        Get
            CustomType = lCustomType
        End Get
        Set(ByVal Value As Integer)
            If lCustomType <> Value Then
                lCustomType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomFlag() As Integer
        Get
            CustomFlag = lCustomFlag
        End Get
        Set(ByVal Value As Integer)
            If lCustomFlag <> Value Then
                lCustomFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomPsn() As String
        Get
            CustomPsn = strCustomPsn
        End Get
        Set(ByVal Value As String)
            If strCustomPsn <> Value Then
                strCustomPsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomDate() As Date
        Get
            CustomDate = dtCustomDate
        End Get
        Set(ByVal Value As Date)
            If dtCustomDate <> Value Then
                dtCustomDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomNote() As String
        Get
            CustomNote = strCustomNote
        End Get
        Set(ByVal Value As String)
            If strCustomNote <> Value Then
                strCustomNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearanceNo() As String
        Get
            ClearanceNo = strClearanceNo
        End Get
        Set(ByVal Value As String)
            If strClearanceNo <> Value Then
                strClearanceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearanceCode() As String
        Get
            ClearanceCode = strClearanceCode
        End Get
        Set(ByVal Value As String)
            If strClearanceCode <> Value Then
                strClearanceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearanceLow() As Integer
        Get
            ClearanceLow = lClearanceLow
        End Get
        Set(ByVal Value As Integer)
            If lClearanceLow <> Value Then
                lClearanceLow = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearanceType() As Integer
        Get
            ClearanceType = lClearanceType
        End Get
        Set(ByVal Value As Integer)
            If lClearanceType <> Value Then
                lClearanceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearanceFlag() As Integer
        Get
            ClearanceFlag = lClearanceFlag
        End Get
        Set(ByVal Value As Integer)
            If lClearanceFlag <> Value Then
                lClearanceFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearancePsn() As String
        Get
            ClearancePsn = strClearancePsn
        End Get
        Set(ByVal Value As String)
            If strClearancePsn <> Value Then
                strClearancePsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearanceDate() As Date
        Get
            ClearanceDate = dtClearanceDate
        End Get
        Set(ByVal Value As Date)
            If dtClearanceDate <> Value Then
                dtClearanceDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearanceNote() As String
        Get
            ClearanceNote = strClearanceNote
        End Get
        Set(ByVal Value As String)
            If strClearanceNote <> Value Then
                strClearanceNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemID() As Integer
        Get
            InPreItemID = lInPreItemID
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemID <> Value Then
                lInPreItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemID() As Integer
        Get
            OutPreItemID = lOutPreItemID
        End Get
        Set(ByVal Value As Integer)
            If lOutPreItemID <> Value Then
                lOutPreItemID = Value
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

    Public Property CusOut1ID() As Integer
        Get
            CusOut1ID = lCusOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lCusOut1ID <> Value Then
                lCusOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CusOut2ID() As Integer
        Get
            CusOut2ID = lCusOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lCusOut2ID <> Value Then
                lCusOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CusOut3ID() As Integer
        Get
            CusOut3ID = lCusOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lCusOut3ID <> Value Then
                lCusOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageID() As Integer
        Get
            MortgageID = lMortgageID
        End Get
        Set(ByVal Value As Integer)
            If lMortgageID <> Value Then
                lMortgageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortReleaseID() As Integer
        Get
            MortReleaseID = lMortReleaseID
        End Get
        Set(ByVal Value As Integer)
            If lMortReleaseID <> Value Then
                lMortReleaseID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' lKey defaults to -1, meaning reload the current ID.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo MyErrorHandler

        Dim bResult As Boolean

        If lKey < 0 Then lKey = lInItemCustomID
        ' After ClearData the ID is also -1, so this exit returns False without reading the
        ' database or setting a message.
        If lKey < 0 Then Exit Function

        bResult = False
        ' On success the key is stored and the status becomes Loaded; a missing row or a runtime
        ' error jumps to the handler.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lInItemCustomID = lKey
                bResult = True
            Else
                GoTo MyErrorHandler
            End If
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjLoaded
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo MyErrorHandler
        End If

        LoadFromDB = bResult
        Exit Function

MyErrorHandler:
        ' A failed load wipes the fields and resets to New, so the previous values are gone after
        ' any failed reload.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a stored row into a template: the fields are kept but the status becomes New, so the
    ''' next SaveToDB inserts a fresh row and replaces lInItemCustomID with the new insert ID. The
    ''' key column is not in the INSERT list, so the old key never clashes.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lInItemCustomID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lInItemCustomID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjLoaded Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' The status picks the action. Example: a loaded row whose CustomQty is changed from 10 to 12
    ''' is Modified and gets an UPDATE; a row built after ClearData is New and gets an INSERT.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo MyErrorHandler

        Dim bResult As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect Then

            Select Case lObjStatus

                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
                    strSQL = GetInsertSQL()
                    ' The returned insert ID overwrites the key even when it is 0 or less; such a
                    ' value counts as failure and the status stays New.
                    lInItemCustomID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInItemCustomID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjLoaded
                        SaveToDB = True : Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo MyErrorHandler
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjModified
                    ' The UPDATE is keyed on lInItemCustomID; on success the status returns to
                    ' Loaded, so repeat saves do nothing until a setter changes a field.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjLoaded
                        SaveToDB = True : Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo MyErrorHandler
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjLoaded
                    SaveToDB = True
                    Exit Function

                ' Any other status, such as sysObjDeleted, is refused.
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
    ''' Removes a row by key, defaulting to the current ID. On success ClearData wipes this object
    ''' even when a different key was passed in as the argument.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo MyErrorHandler

        Dim strSQL As String

        If lKey < 0 Then lKey = lInItemCustomID
        ' With no argument on a cleared object the key is -1, so the call fails before any
        ' database access.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then

            strSQL = "Delete From WMSInItemCustom " & "Where " & "InItemCustomID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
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

        ' Reached only after a successful delete; leaves ID -1 and status New.
        ClearData()

        Exit Function

MyErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

#End Region

#Region "Class Functions : Object Private Functions"

    ''' <summary>
    ''' Reads one row by key into the fields, passing each value through the service's SB_MyVal,
    ''' SB_MyTrim or DB_MyDate helper by type. It sets neither the key nor the status; LoadFromDB
    ''' does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo MyErrorHandler

        Dim rs As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From WMSInItemCustom Where InItemCustomID = " & lKey
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No matching row returns False with the recordset closed, which LoadFromDB treats as a
        ' failure.
        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Column names here must match the table and the lists in GetUpdateSQL and GetInsertSQL; a
        ' missing column raises an error that lands in the handler.
        With rs

            lInItemID = G_objService.SB_MyVal(.Fields("InItemID").Value)
            cCustomQty = G_objService.SB_MyVal(.Fields("CustomQty").Value)
            strCustomNo = G_objService.SB_MyTrim(.Fields("CustomNo").Value)
            strCustomCode = G_objService.SB_MyTrim(.Fields("CustomCode").Value)
            lCustomType = G_objService.SB_MyVal(.Fields("CustomType").Value)
            lCustomFlag = G_objService.SB_MyVal(.Fields("CustomFlag").Value)
            strCustomPsn = G_objService.SB_MyTrim(.Fields("CustomPsn").Value)
            dtCustomDate = G_objService.DB_MyDate(.Fields("CustomDate").Value)
            strCustomNote = G_objService.SB_MyTrim(.Fields("CustomNote").Value)
            strClearanceNo = G_objService.SB_MyTrim(.Fields("ClearanceNo").Value)
            strClearanceCode = G_objService.SB_MyTrim(.Fields("ClearanceCode").Value)
            lClearanceLow = G_objService.SB_MyVal(.Fields("ClearanceLow").Value)
            lClearanceType = G_objService.SB_MyVal(.Fields("ClearanceType").Value)
            lClearanceFlag = G_objService.SB_MyVal(.Fields("ClearanceFlag").Value)
            strClearancePsn = G_objService.SB_MyTrim(.Fields("ClearancePsn").Value)
            dtClearanceDate = G_objService.DB_MyDate(.Fields("ClearanceDate").Value)
            strClearanceNote = G_objService.SB_MyTrim(.Fields("ClearanceNote").Value)
            lInPreItemID = G_objService.SB_MyVal(.Fields("InPreItemID").Value)
            lOutPreItemID = G_objService.SB_MyVal(.Fields("OutPreItemID").Value)
            lPalletDtlID = G_objService.SB_MyVal(.Fields("PalletDtlID").Value)
            lOrderBillID = G_objService.SB_MyVal(.Fields("OrderBillID").Value)
            lCusOut1ID = G_objService.SB_MyVal(.Fields("CusOut1ID").Value)
            lCusOut2ID = G_objService.SB_MyVal(.Fields("CusOut2ID").Value)
            lCusOut3ID = G_objService.SB_MyVal(.Fields("CusOut3ID").Value)
            lMortgageID = G_objService.SB_MyVal(.Fields("MortgageID").Value)
            lMortReleaseID = G_objService.SB_MyVal(.Fields("MortReleaseID").Value)

        End With
        rs.Close()

        Exit Function

MyErrorHandler:
        ' rs is still Nothing if the query itself raised, hence the check before closing.
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False

    End Function

    ''' <summary>
    ''' Builds one UPDATE covering all 26 data columns from the current fields. Strings pass through
    ''' SB_FormatSQLString inside single quotes, dates are written as yyyy-MM-dd HH:mm:ss text, and
    ''' numbers are concatenated bare. Example: lInItemID 5 and cCustomQty 10 start the list with
    ''' InItemID=5,CustomQty=10,
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQLTmp As String

        strSQLTmp = "Update WMSInItemCustom Set "

        strSQLTmp = strSQLTmp & "InItemID=" & lInItemID & ","
        strSQLTmp = strSQLTmp & "CustomQty=" & cCustomQty & ","
        strSQLTmp = strSQLTmp & "CustomNo='" & G_objService.SB_FormatSQLString(strCustomNo) & "',"
        strSQLTmp = strSQLTmp & "CustomCode='" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQLTmp = strSQLTmp & "CustomType=" & lCustomType & ","
        strSQLTmp = strSQLTmp & "CustomFlag=" & lCustomFlag & ","
        strSQLTmp = strSQLTmp & "CustomPsn='" & G_objService.SB_FormatSQLString(strCustomPsn) & "',"
        strSQLTmp = strSQLTmp & "CustomDate='" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLTmp = strSQLTmp & "CustomNote='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQLTmp = strSQLTmp & "ClearanceNo='" & G_objService.SB_FormatSQLString(strClearanceNo) & "',"
        strSQLTmp = strSQLTmp & "ClearanceCode='" & G_objService.SB_FormatSQLString(strClearanceCode) & "',"
        strSQLTmp = strSQLTmp & "ClearanceLow=" & lClearanceLow & ","
        strSQLTmp = strSQLTmp & "ClearanceType=" & lClearanceType & ","
        strSQLTmp = strSQLTmp & "ClearanceFlag=" & lClearanceFlag & ","
        strSQLTmp = strSQLTmp & "ClearancePsn='" & G_objService.SB_FormatSQLString(strClearancePsn) & "',"
        strSQLTmp = strSQLTmp & "ClearanceDate='" & Format(dtClearanceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLTmp = strSQLTmp & "ClearanceNote='" & G_objService.SB_FormatSQLString(strClearanceNote) & "',"
        strSQLTmp = strSQLTmp & "InPreItemID=" & lInPreItemID & ","
        strSQLTmp = strSQLTmp & "OutPreItemID=" & lOutPreItemID & ","
        strSQLTmp = strSQLTmp & "PalletDtlID=" & lPalletDtlID & ","
        strSQLTmp = strSQLTmp & "OrderBillID=" & lOrderBillID & ","
        strSQLTmp = strSQLTmp & "CusOut1ID=" & lCusOut1ID & ","
        strSQLTmp = strSQLTmp & "CusOut2ID=" & lCusOut2ID & ","
        strSQLTmp = strSQLTmp & "CusOut3ID=" & lCusOut3ID & ","
        strSQLTmp = strSQLTmp & "MortgageID=" & lMortgageID & ","
        ' The last column carries no trailing comma, so a column added after it needs a comma
        ' appended here.
        strSQLTmp = strSQLTmp & "MortReleaseID=" & lMortReleaseID & ""

        ' The key itself is never in the SET list; it only selects the row.
        strSQLTmp = strSQLTmp & " Where InItemCustomID=" & lInItemCustomID

        GetUpdateSQL = strSQLTmp

    End Function

    ''' <summary>
    ''' Column names and values are written as two separate lists that must stay in the same order,
    ''' 26 entries each. The key column is left out so the database assigns it and SaveToDB reads it
    ''' back.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQLTmp As String

        strSQLTmp = "Insert Into WMSInItemCustom ("

        strSQLTmp = strSQLTmp & "InItemID,"
        strSQLTmp = strSQLTmp & "CustomQty,"
        strSQLTmp = strSQLTmp & "CustomNo,"
        strSQLTmp = strSQLTmp & "CustomCode,"
        strSQLTmp = strSQLTmp & "CustomType,"
        strSQLTmp = strSQLTmp & "CustomFlag,"
        strSQLTmp = strSQLTmp & "CustomPsn,"
        strSQLTmp = strSQLTmp & "CustomDate,"
        strSQLTmp = strSQLTmp & "CustomNote,"
        strSQLTmp = strSQLTmp & "ClearanceNo,"
        strSQLTmp = strSQLTmp & "ClearanceCode,"
        strSQLTmp = strSQLTmp & "ClearanceLow,"
        strSQLTmp = strSQLTmp & "ClearanceType,"
        strSQLTmp = strSQLTmp & "ClearanceFlag,"
        strSQLTmp = strSQLTmp & "ClearancePsn,"
        strSQLTmp = strSQLTmp & "ClearanceDate,"
        strSQLTmp = strSQLTmp & "ClearanceNote,"
        strSQLTmp = strSQLTmp & "InPreItemID,"
        strSQLTmp = strSQLTmp & "OutPreItemID,"
        strSQLTmp = strSQLTmp & "PalletDtlID,"
        strSQLTmp = strSQLTmp & "OrderBillID,"
        strSQLTmp = strSQLTmp & "CusOut1ID,"
        strSQLTmp = strSQLTmp & "CusOut2ID,"
        strSQLTmp = strSQLTmp & "CusOut3ID,"
        strSQLTmp = strSQLTmp & "MortgageID,"
        strSQLTmp = strSQLTmp & "MortReleaseID"

        strSQLTmp = strSQLTmp & ") Values("

        ' Values follow the same quoting and date format as GetUpdateSQL, in column order.
        strSQLTmp = strSQLTmp & lInItemID & ","
        strSQLTmp = strSQLTmp & cCustomQty & ","
        strSQLTmp = strSQLTmp & "'" & G_objService.SB_FormatSQLString(strCustomNo) & "',"
        strSQLTmp = strSQLTmp & "'" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQLTmp = strSQLTmp & lCustomType & ","
        strSQLTmp = strSQLTmp & lCustomFlag & ","
        strSQLTmp = strSQLTmp & "'" & G_objService.SB_FormatSQLString(strCustomPsn) & "',"
        strSQLTmp = strSQLTmp & "'" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLTmp = strSQLTmp & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQLTmp = strSQLTmp & "'" & G_objService.SB_FormatSQLString(strClearanceNo) & "',"
        strSQLTmp = strSQLTmp & "'" & G_objService.SB_FormatSQLString(strClearanceCode) & "',"
        strSQLTmp = strSQLTmp & lClearanceLow & ","
        strSQLTmp = strSQLTmp & lClearanceType & ","
        strSQLTmp = strSQLTmp & lClearanceFlag & ","
        strSQLTmp = strSQLTmp & "'" & G_objService.SB_FormatSQLString(strClearancePsn) & "',"
        strSQLTmp = strSQLTmp & "'" & Format(dtClearanceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLTmp = strSQLTmp & "'" & G_objService.SB_FormatSQLString(strClearanceNote) & "',"
        strSQLTmp = strSQLTmp & lInPreItemID & ","
        strSQLTmp = strSQLTmp & lOutPreItemID & ","
        strSQLTmp = strSQLTmp & lPalletDtlID & ","
        strSQLTmp = strSQLTmp & lOrderBillID & ","
        strSQLTmp = strSQLTmp & lCusOut1ID & ","
        strSQLTmp = strSQLTmp & lCusOut2ID & ","
        strSQLTmp = strSQLTmp & lCusOut3ID & ","
        strSQLTmp = strSQLTmp & lMortgageID & ","
        strSQLTmp = strSQLTmp & lMortReleaseID & ""

        strSQLTmp = strSQLTmp & ")"

        GetInsertSQL = strSQLTmp

    End Function

    ''' <summary>
    ''' Resets the status to New and every row field: key and link IDs to -1, quantities, types and
    ''' flags to 0, strings to empty, and both dates to 1900-01-01. strErrorMsg and bContentChange
    ''' keep their values.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
        lInItemCustomID = -1
        lInItemID = -1
        cCustomQty = 0
        strCustomNo = ""
        strCustomCode = ""
        lCustomType = 0
        lCustomFlag = 0
        strCustomPsn = ""
        ' The date is assigned from text, which compiles only because Option Strict is Off.
        dtCustomDate = "1900-01-01"
        strCustomNote = ""
        strClearanceNo = ""
        strClearanceCode = ""
        lClearanceLow = 0
        lClearanceType = 0
        lClearanceFlag = 0
        strClearancePsn = ""
        dtClearanceDate = "1900-01-01"
        strClearanceNote = ""
        lInPreItemID = -1
        lOutPreItemID = -1
        lPalletDtlID = -1
        lOrderBillID = -1
        lCusOut1ID = -1
        lCusOut2ID = -1
        lCusOut3ID = -1
        lMortgageID = -1
        lMortReleaseID = -1

    End Sub

    ''' <summary>
    ''' The constructor's reset point; it simply delegates to ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    ''' <summary>
    ''' Only Loaded moves to Modified. A New object stays New so its first save still inserts,
    ''' Modified stays Modified, and Deleted is left unchanged. Example: LoadFromDB then CustomQty =
    ''' 5 gives Modified; ClearData then CustomQty = 5 stays New.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjModified
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjModified
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjDeleted
        End Select

    End Sub

#Region "check代码"
    '功能：验证InBillInit和original的数量是否符合逻辑
    '输入：DoCustomQty建议的报关数量
    '      DoInItemID：货物进仓ID
    '输出：true or false
    Public Function DoJudge(ByVal DoCustomQty As Decimal, ByVal DoInItemID As Integer, ByVal DoInItemCustomID As Integer) As Boolean
        ' GetCustomType also writes the material's type onto the WMSInItem row, so this check
        ' updates that row before anything is compared.
        Dim lType As Integer = GetCustomType(DoInItemID)
        Dim rs As ADODB.Recordset
        ' The query returns the remaining stock (InItemQty minus InItemOutQty) minus the summed
        ' CustomQty already recorded for the item, with CASE turning an empty sum into 0. Type 1
        ' counts only rows with CustomFlag=1, type 2 only rows with both flags set, and any other
        ' type counts every row. Example: 100 in, 30 out and flagged rows totalling 80 give 70 -
        ' 80 = -10.
        Dim strSQL As String = "select (select InItemQty-InItemOutQty from WMSInItem where InItemID=" & DoInItemID & ")-" & _
            "(select case when sum(CustomQty) is null then 0 else sum(CustomQty) end from WMSInItemCustom where InItemID=" & DoInItemID
        If lType = 1 Then
            strSQL = strSQL & " and CustomFlag=1)"
        ElseIf lType = 2 Then
            strSQL = strSQL & " and CustomFlag=1 and ClearanceFlag=1)"
        Else
            strSQL = strSQL & ")"
        End If
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rs.EOF Then
            ' A negative result means the recorded quantity exceeds stock. Without a row ID (below
            ' 0) the check just fails; with one, the flag counted for that type is cleared on that
            ' row so its quantity drops out of the next sum, and the check still fails. An empty
            ' result set passes.
            If rs.Fields(0).Value < 0 Then
                If DoInItemCustomID < 0 Then Return False
                Dim strSQL1 As String = ""
                If lType = 1 Then
                    strSQL1 = "update WMSInItemCustom set CustomFlag=0 where InItemCustomID=" & DoInItemCustomID
                ElseIf lType = 2 Then
                    strSQL1 = "update WMSInItemCustom set ClearanceFlag=0 where InItemCustomID=" & DoInItemCustomID
                End If
                G_objService.DB_ExecUpdateSQL(strSQL1, False)
                Return False
            End If
        End If
        Return True
    End Function

    '功能：验证成功后实现报关的审核登记
    '输入：DoCustomQty：登记数量
    '      DoInItemID：货物进仓ID
    Public Function DoEntry(ByVal DoCustomQty As Decimal, ByVal DoInItemID As Integer, ByVal DoInItemCustomID As Integer) As Boolean
        ' Reads the item's InItemQtyCus1 first, keeping 0 if the item cannot be loaded, then runs
        ' DoJudge, and only if that passes writes the reduced value back. Example: InItemQtyCus1
        ' 50 and DoCustomQty 20 store 30.
        Dim inItemCusQty As Integer
        Dim objInItem As New WMSInItem
        objInItem.SetService(G_objService)
        inItemCusQty = 0
        If objInItem.LoadFromDB(DoInItemID) Then
            inItemCusQty = objInItem.InItemQtyCus1
        End If

        If Not DoJudge(DoCustomQty, DoInItemID, DoInItemCustomID) Then Return False
        ' The new value is computed from the figure read before DoJudge ran, not read again
        ' afterwards.
        Dim strSQL As String = "update WMSInItem set InItemQtyCus1=" & (inItemCusQty - DoCustomQty) & " where InItemID=" & DoInItemID
        G_objService.DB_ExecUpdateSQL(strSQL, False)
        Return True

    End Function

    '功能：获得当前货物的报关类型
    '输入：货物进仓ID
    '输出：返货报关类型
    Public Function GetCustomType(ByVal DoInItemID As Integer) As Integer
        ' Finds the material through the item's InItemCargoNo and takes its CustomType; with no
        ' match lType stays 0. That value is then written to WMSInItem.CustomType, so each call
        ' both reads and updates the item row.
        Dim lType As Integer
        Dim strSQL As String = "select CustomType from MTMaterial where MaterialNo=(select InItemCargoNo from WMSInItem where InItemID=" & DoInItemID & ")"
        Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rs.EOF Then
            lType = rs.Fields(0).Value
        End If
        Dim strSQL1 As String = "update WMSInItem set CustomType=" & lType & " where InItemID=" & DoInItemID
        G_objService.DB_ExecUpdateSQL(strSQL1, False)
        Return lType
    End Function

    '功能：获得当前货物库存数量
    '输入：货物进仓ID
    '输出：返回库存数量
    Public Function Getkc(ByVal DoInItemID As Integer) As Integer
        ' Stock on hand is InItemQty minus InItemOutQty, e.g. 100 in and 30 out gives 70; 0 is
        ' returned when the item row is missing.
        Dim lKc As Integer
        Dim strSQL As String = "select InItemQty-InItemOutQty from WMSInItem where InItemID=" & DoInItemID
        Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rs.EOF Then
            lKc = rs.Fields(0).Value
        End If
        Return lKc
    End Function

#End Region


    '新加货物可报关的数量（可报关数量=货物进仓数量）
    Public Sub SetInItemCus(ByVal InItemID As Integer)
        ' Seeds the customs-available quantity once per item. Only when InItemQtyCus1 is 0 and no
        ' WMSInItemCustom rows exist for the item is it set to the full InItemQty and saved
        ' through WMSInItem. Example: a new item of 100 with no custom rows gets 100, while an
        ' item drawn down to 0 by earlier entries keeps 0 because its rows exist.
        Dim objInItem As New WMSInItem
        objInItem.SetService(G_objService)
        If objInItem.LoadFromDB(InItemID) Then
            If objInItem.InItemQtyCus1 = 0 Then
                ' Any existing custom row, whatever its flags, blocks the seeding.
                Dim strsql As String = "select count(*) from WMSInItemCustom where InItemID=" & InItemID
                Dim rsd As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strsql, False)
                If Not rsd.EOF Then
                    If rsd.Fields(0).Value = 0 Then
                        objInItem.InItemQtyCus1 = objInItem.InItemQty
                        ' A save failure only records a message here; the method returns nothing
                        ' to the caller.
                        If Not objInItem.SaveToDB() Then
                            strErrorMsg = "没有此货物！"
                        End If
                    End If
                End If

            End If
        End If
    End Sub

#End Region
End Class
