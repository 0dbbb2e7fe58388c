' Maps one row of the PricePort table, a delivery port on a quote, to a status-tracked object with
' the same load, copy, save and delete pattern driven by lObjStatus and ChangeObjStatus. After
' each successful insert, update or delete, UpdateToPriceMain rebuilds the summary fields of the
' PriceMain record the port belongs to. It builds them from all PricePort rows of that quote, and
' GetRelatePort adds every port in the same cities. lDBPriceID remembers the quote ID last read or
' written, so a port moved between quotes refreshes both.
Option Strict Off
Option Explicit On
Imports System.data.sqldbtype
Imports ADODB

Public Class PricePort
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' New inserts, ToModify updates and Saved skips database work; any other value makes SaveToDB
    ''' fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Appended to and never reset, so earlier failure text stays in front.
    ''' </summary>
    Private strErrorMsg As String

    Private lPriPortID As Integer
    Private lPriceID As Integer
    ''' <summary>
    ''' PriceID as last read from or written to the database; SaveToDB compares it with lPriceID to
    ''' spot a port moved to another quote.
    ''' </summary>
    Private lDBPriceID As Integer
    Private strDeliveryPortNo As String
    Private strDisAgentNo As String
    Private strDaysNote As String
    Private strPortNote As String

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Keeps the service only if it is connected; every database method below uses G_objService, so
    ''' this call has to succeed first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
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
    ''' This setter makes no status change, unlike PriceID and the string setters, which call
    ''' ChangeObjStatus on a real change.
    ''' </summary>
    Public Property PriPortID() As Integer
        Get
            PriPortID = lPriPortID
        End Get

        Set(ByVal Value As Integer)
            lPriPortID = Value
        End Set
    End Property

    Public Property PriceID() As Integer
        Get
            PriceID = lPriceID
        End Get

        Set(ByVal Value As Integer)
            If lPriceID <> Value Then
                lPriceID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get

        Set(ByVal Value As String)
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisAgentNo() As String
        Get
            DisAgentNo = strDisAgentNo
        End Get

        Set(ByVal Value As String)
            If strDisAgentNo <> Value Then
                strDisAgentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DaysNote() As String
        Get
            DaysNote = strDaysNote
        End Get

        Set(ByVal Value As String)
            If strDaysNote <> Value Then
                strDaysNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortNote() As String
        Get
            PortNote = strPortNote
        End Get

        Set(ByVal Value As String)
            If strPortNote <> Value Then
                strPortNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row by key, or by the current ID when no key is given, and marks the object Saved.
    ''' A missing row or an error clears the object through ClearData and returns False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim bResult As Boolean

        If lKey < 0 Then lKey = lPriPortID

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        bResult = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lPriPortID = lKey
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
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Turns a loaded row into a template for a new row: the data and the quote ID stay, the ID
    ''' becomes -1 and the status New, so SaveToDB inserts.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lPriPortID

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' The same row is already loaded and unchanged, so there is no reread. As on the reload
        ' path, the ID drops to -1 and the status flips to New, so the copy is written as a new row.
        If lKey = lPriPortID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusSaved Then
            lPriPortID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew
            CopyFromDB = True
            Exit Function
        End If

        If LoadFromDB(lKey) Then
            lPriPortID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew
            CopyFromDB = True
            Exit Function
        Else
            CopyFromDB = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Writes according to status and then refreshes the owning quote's summaries. After an insert,
    ''' the returned ID must be above 0 to count as success.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo L1

        Dim bResult As Boolean
        Dim strSQL As String
        Dim lNewPriceID As Integer

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew

                    strSQL = GetInsertSQL()

                    lPriPortID = G_objService.DB_GetInsertID(strSQL)

                    If lPriPortID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusSaved
                        bResult = True
                        ' The quote just written becomes the database value, so a later move to
                        ' another quote can be detected.
                        lDBPriceID = lPriceID
                        Call UpdateToPriceMain()
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.lObjStatusToModify

                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusSaved
                        bResult = True
                        Call UpdateToPriceMain()
                        ' A port moved to another quote also drops out of the old quote's lists.
                        If lDBPriceID <> lPriceID Then
                            ' Example: loaded with PriceID 7 and set to 9, the call above rebuilds
                            ' quote 9. Here lPriceID is set to 7 for one call, so quote 7 is
                            ' rebuilt without this port, and then 9 is put back.
                            lNewPriceID = lPriceID
                            lPriceID = lDBPriceID
                            Call UpdateToPriceMain()
                            lPriceID = lNewPriceID
                        End If
                        ' Both values now match, so the next update refreshes only one quote.
                        lDBPriceID = lPriceID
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
    ''' Deletes by key or by the current ID, refreshes the quote the row belonged to and then clears
    ''' the object. A negative key fails at once.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim bResult As Boolean
        Dim strSQL As String

        If lKey < 0 Then lKey = lPriPortID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bResult = False
        If G_objService.DB_IsConnect Then

            ' The row is read first so that lPriceID names the quote to rebuild. If the row is not
            ' found, LoadFromDB clears the object, lPriceID becomes -1 and no quote is rebuilt,
            ' although its message stays in strErrorMsg.
            LoadFromDB(lKey)

            strSQL = "Delete PricePort Where PriPortID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew
                bResult = True
                ' This runs after the delete, so the rebuilt lists no longer include this port.
                Call UpdateToPriceMain()
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bResult = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Call ClearData()

        Delete = bResult
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function


    End Function

    ''' <summary>
    ''' Fills the data fields and lDBPriceID from the row, while callers set the ID and the status.
    ''' It returns False with the fields unchanged when no row matches.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsSvcData As ADODB.Recordset
        Dim bResult As Boolean
        Dim strSQL As String

        strSQL = "Select * From PricePort Where PriPortID = " & lKey

        rsSvcData = G_objService.DB_ExecSelectSQL(strSQL)


        If rsSvcData.EOF Then
            bResult = False
            rsSvcData.Close()
            Exit Function
        Else
            bResult = True
        End If

        lPriceID = G_objService.SB_MyVal(rsSvcData.Fields("PriceID").Value)
        lDBPriceID = lPriceID
        strDeliveryPortNo = G_objService.SB_MyTrim(rsSvcData.Fields("DeliveryPortNo").Value)
        strDisAgentNo = G_objService.SB_MyTrim(rsSvcData.Fields("DisAgentNo").Value)
        strDaysNote = G_objService.SB_MyTrim(rsSvcData.Fields("DaysNote").Value)
        strPortNote = G_objService.SB_MyTrim(rsSvcData.Fields("PortNote").Value)
        rsSvcData.Close()

        LoadDataFromDB = bResult
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Builds an UPDATE of all data columns keyed on PriPortID; numbers go in bare, and strings are
    ''' passed through SB_FormatSQLString and single-quoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update PricePort Set "

        strSQL = strSQL & "PriceID=" & lPriceID & ","
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "DisAgentNo='" & G_objService.SB_FormatSQLString(strDisAgentNo) & "',"
        strSQL = strSQL & "DaysNote='" & G_objService.SB_FormatSQLString(strDaysNote) & "',"
        strSQL = strSQL & "PortNote='" & G_objService.SB_FormatSQLString(strPortNote) & "'"

        strSQL = strSQL & " Where PriPortID=" & lPriPortID

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' The column list and the value list are paired by position and must stay in the same order;
    ''' PriPortID comes back from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into PricePort ("

        strSQL = strSQL & "PriceID,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "DisAgentNo,"
        strSQL = strSQL & "DaysNote,"
        strSQL = strSQL & "PortNote"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & lPriceID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDaysNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortNote) & "'"

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets to a blank New object with IDs of -1 and empty strings; lDBPriceID is not touched
    ''' here.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lObjStatusNew
        lPriPortID = -1

        lPriceID = -1
        strDeliveryPortNo = ""
        strDisAgentNo = ""
        strDaysNote = ""
        strPortNote = ""

    End Sub

    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only Saved becomes ToModify, and the other states stay as they are, so a New object still
    ''' inserts.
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

    ''' <summary>
    ''' Rebuilds the four summary fields of the PriceMain record whose ID is lPriceID and saves it.
    ''' Nothing happens when lPriceID is 0 or less or when the record cannot be loaded, and the
    ''' result of the save is not checked.
    ''' </summary>
    Private Sub UpdateToPriceMain()

        Dim objPriceMain As New PriceMain
        Dim rsData As ADODB.Recordset
        Dim strAllPortNos As String
        Dim strAllPortNames As String
        Dim strAllCountryNos As String
        Dim strAllRelatePortNos As String
        '同一城市的所有其它港口
        strAllPortNos = ""
        strAllPortNames = ""
        strAllCountryNos = ""
        strAllRelatePortNos = ""

        objPriceMain.SetService(G_objService)

        If lPriceID > 0 Then
            If objPriceMain.LoadFromDB(lPriceID) Then
                ' The *= join is the older outer-join form, so a port that has no MTPort row still
                ' comes back, without MTPort values.
                rsData = G_objService.DB_ExecSelectSQL("Select DeliveryPortNo,MTPort.PortNameE,CityNo,CountryNo From PricePort,MTPort Where PricePort.DeliveryPortNo *= MTPort.PortNo And PriceID=" & lPriceID)

                While Not rsData.EOF
                    ' Example: ports P1 (name A, country X) and P2 (name B, country X) give 'P1 P2
                    ' ', 'A ; B ; ' and 'X '.
                    strAllPortNos = strAllPortNos & G_objService.SB_MyTrim(rsData.Fields("DeliveryPortNo").Value) & " "
                    strAllPortNames = strAllPortNames & G_objService.SB_MyTrim(rsData.Fields("PortNameE").Value) & " ; "
                    ' A country is added only when its text does not already occur anywhere in the
                    ' list.
                    If InStr(strAllCountryNos, G_objService.SB_MyTrim(rsData.Fields("CountryNo").Value)) < 1 Then
                        strAllCountryNos = strAllCountryNos & G_objService.SB_MyTrim(rsData.Fields("CountryNo").Value) & " "
                    End If

                    'Get Relate Port
                    Call GetRelatePort(strAllRelatePortNos, G_objService.SB_MyTrim(rsData.Fields("CityNo").Value))

                    rsData.MoveNext()
                End While
                rsData.Close()

                objPriceMain.AllPortNos = strAllPortNos
                objPriceMain.AllPortNames = strAllPortNames
                objPriceMain.AllCountryNos = strAllCountryNos
                objPriceMain.AllRelatePortNos = strAllRelatePortNos

                objPriceMain.SaveToDB()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends to the caller's list, passed ByRef, each MTPort port in the given city that is not
    ''' already in it. An empty city adds nothing.
    ''' </summary>
    Private Sub GetRelatePort(ByRef strRelateAllPortNos As String, ByVal strCityNo As String)

        Dim rsData As ADODB.Recordset
        Dim bProcessed As Boolean

        bProcessed = (strCityNo.Length = 0)
        If bProcessed Then Exit Sub

        rsData = G_objService.DB_ExecSelectSQL("Select PortNo From MTPort Where CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "'")
        While Not rsData.EOF
            ' Padding both sides with spaces matches whole entries only: with the list 'AB ' and
            ' port 'A', ' A ' is not found in ' AB ', so 'A ' is appended.
            If InStr(" " & strRelateAllPortNos, " " & G_objService.SB_MyTrim(rsData.Fields("PortNo").Value) & " ") < 1 Then
                strRelateAllPortNos = strRelateAllPortNos & G_objService.SB_MyTrim(rsData.Fields("PortNo").Value) & " "
            End If
            rsData.MoveNext()
        End While
        rsData.Close()


    End Sub

End Class
