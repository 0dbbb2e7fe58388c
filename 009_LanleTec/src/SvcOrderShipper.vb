' Holds one shipper, consignee and notifier record of a service order and maps it to one row of
' the SvcOrderShipper table, keyed by an integer ID. All database work goes through the
' G_objService field, so SetService must succeed before any load, save or delete. Property setters
' move the status from Norm to Changed through ChangeObjStatus. SaveToDB then picks an insert or
' an update from that status and sets it back to Norm on success. LoadFromDB and CopyFromDB fill
' the fields from one row via LoadDataFromDB, and ClearData resets the object to status New with
' ID -1.
Option Strict On

Imports CalvoBex
Imports ADODB

Public Class SvcOrderShipper
    Inherits SysBaseCargo

    ''' <summary>
    ''' Status that SaveToDB acts on: New runs an insert, Changed runs an update, Norm writes
    ''' nothing and returns True, and any other value such as Deleted makes the save fail.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Set by SaveToDB and Delete when they fail and never cleared on success, so after a later
    ''' success ErrorMessage can still show an earlier failure.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the stored row; -1 means the object is not yet stored. A successful insert or load
    ''' sets it, and ClearData sets it back to -1.
    ''' </summary>
    Private lOrderShipperID As Integer
    Private strConsigneeNo As String
    Private strShipper As String
    Private strConsignee As String
    Private strNotifier As String
    ''' <summary>
    ''' The only numeric data field; it is written into SQL without quotes and ClearData resets it
    ''' to 0.
    ''' </summary>
    Private lAsignType As Integer
    Private strBLAgent As String
    Private strShipperNo As String
    Private strNotifierNo As String
    Private strConsigneePerson As String
    Private strConsigneeTel As String
    Private strConsigneeTax As String
    Private strNotifier2 As String
    Private strShipperTel As String
    Private strShipperFax As String
    Private strShipperPersonNo As String
    Private strMark As String
    Private strCargoName As String
    Private strActConsigneeNo As String
    Private strActShipperNo As String

    ''' <summary>
    ''' These address fields and ActNotifierNo follow the same rules as the fields above: they are
    ''' read, written and cleared in the same way.
    ''' </summary>
    Private strShipperAddress As String
    Private strConsigneeAddress As String
    Private strNotifierAddress As String
    Private strActShipperAddress As String
    Private strActConsigneeAddress As String
    Private strActNotifierAddress As String
    Private strActNotifierNo As String

    '服务：初始化
    Public Sub New()

        ' ClearData runs from here, so a new object starts with status New, ID -1 and empty
        ' strings. The service is not set here; SetService must be called before any database
        ' work.
        SetDefaultNew()

    End Sub

    '服务：设置服务端服务对象
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        ' A disconnected service is refused: the call returns False and any service set earlier
        ' stays in place.
        If Not objSvc.DB_IsConnect Then
            Return False
        End If
        G_objService = objSvc
        Return True

    End Function

    '对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)

            ' The setter writes the status directly, not through ChangeObjStatus, so callers can
            ' force any state. For example, setting Norm makes SaveToDB skip the write, and
            ' setting Changed forces an update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If

        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    '单据编号
    Public Property OrderShipperID() As Integer
        Get
            Return lOrderShipperID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the ID does not mark the object as changed. On a Changed object, the next
            ' update is aimed at the new ID. On a Norm object, SaveToDB writes nothing.
            lOrderShipperID = Value
        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            Return strConsigneeNo
        End Get
        Set(ByVal Value As String)
            ' Each setter marks the object only when the value differs, so assigning the same text
            ' to a loaded object leaves it Norm. Under VB string comparison, Nothing equals "", so
            ' assigning Nothing to an empty field counts as no change and the field stays "".
            If strConsigneeNo <> Value Then
                strConsigneeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Shipper() As String
        Get
            Return strShipper
        End Get
        Set(ByVal Value As String)
            If strShipper <> Value Then
                strShipper = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Consignee() As String
        Get
            Return strConsignee
        End Get
        Set(ByVal Value As String)
            If strConsignee <> Value Then
                strConsignee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Notifier() As String
        Get
            Return strNotifier
        End Get
        Set(ByVal Value As String)
            If strNotifier <> Value Then
                strNotifier = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AsignType() As Integer
        Get
            Return lAsignType
        End Get
        Set(ByVal Value As Integer)
            ' Same rule for the numeric field: assigning 3 when AsignType is already 3 leaves the
            ' status alone.
            If lAsignType <> Value Then
                lAsignType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLAgent() As String
        Get
            Return strBLAgent
        End Get
        Set(ByVal Value As String)
            If strBLAgent <> Value Then
                strBLAgent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShipperNo() As String
        Get
            Return strShipperNo
        End Get
        Set(ByVal Value As String)
            If strShipperNo <> Value Then
                strShipperNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NotifierNo() As String
        Get
            Return strNotifierNo
        End Get
        Set(ByVal Value As String)
            If strNotifierNo <> Value Then
                strNotifierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneePerson() As String
        Get
            Return strConsigneePerson
        End Get
        Set(ByVal Value As String)
            If strConsigneePerson <> Value Then
                strConsigneePerson = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeTel() As String
        Get
            Return strConsigneeTel
        End Get
        Set(ByVal Value As String)
            If strConsigneeTel <> Value Then
                strConsigneeTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeTax() As String
        Get
            Return strConsigneeTax
        End Get
        Set(ByVal Value As String)
            If strConsigneeTax <> Value Then
                strConsigneeTax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Notifier2() As String
        Get
            Return strNotifier2
        End Get
        Set(ByVal Value As String)
            If strNotifier2 <> Value Then
                strNotifier2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShipperTel() As String
        Get
            Return strShipperTel
        End Get
        Set(ByVal Value As String)
            If strShipperTel <> Value Then
                strShipperTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShipperFax() As String
        Get
            Return strShipperFax
        End Get
        Set(ByVal Value As String)
            If strShipperFax <> Value Then
                strShipperFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShipperPersonNo() As String
        Get
            Return strShipperPersonNo
        End Get
        Set(ByVal Value As String)
            If strShipperPersonNo <> Value Then
                strShipperPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mark() As String
        Get
            Return strMark
        End Get
        Set(ByVal Value As String)
            If strMark <> Value Then
                strMark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoName() As String
        Get
            Return strCargoName
        End Get
        Set(ByVal Value As String)
            If strCargoName <> Value Then
                strCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ActConsigneeNo() As String
        Get
            Return strActConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strActConsigneeNo <> Value Then
                strActConsigneeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ActShipperNo() As String
        Get
            Return strActShipperNo
        End Get
        Set(ByVal Value As String)
            If strActShipperNo <> Value Then
                strActShipperNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShipperAddress() As String
        Get
            Return strShipperAddress
        End Get
        Set(ByVal Value As String)
            If strShipperAddress <> Value Then
                strShipperAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ConsigneeAddress() As String
        Get
            Return strConsigneeAddress
        End Get
        Set(ByVal Value As String)
            If strConsigneeAddress <> Value Then
                strConsigneeAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property NotifierAddress() As String
        Get
            Return strNotifierAddress
        End Get
        Set(ByVal Value As String)
            If strNotifierAddress <> Value Then
                strNotifierAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ActShipperAddress() As String
        Get
            Return strActShipperAddress
        End Get
        Set(ByVal Value As String)
            If strActShipperAddress <> Value Then
                strActShipperAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ActConsigneeAddress() As String
        Get
            Return strActConsigneeAddress
        End Get
        Set(ByVal Value As String)
            If strActConsigneeAddress <> Value Then
                strActConsigneeAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ActNotifierAddress() As String
        Get
            Return strActNotifierAddress
        End Get
        Set(ByVal Value As String)
            If strActNotifierAddress <> Value Then
                strActNotifierAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ActNotifierNo() As String
        Get
            Return strActNotifierNo
        End Get
        Set(ByVal Value As String)
            If strActNotifierNo <> Value Then
                strActNotifierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '服务：从数据库中读入对象
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' A negative key falls back to the current ID. On a fresh object that ID is -1, so
        ' LoadFromDB() with no argument returns False without querying. Key 0 is accepted and
        ' queried.
        If lKey < 0 Then

            lKey = lOrderShipperID

        End If

        If lKey < 0 Then
            Return False
        End If

        If Not LoadDataFromDB(lKey) Then
            ' A failed load does not keep the old content: ClearData empties every field and sets
            ' the ID to -1 and the status to New.
            ClearData()
            Return False
        End If

        ' The ID and status are set only after the row is read, so later setter calls turn Norm
        ' into Changed and SaveToDB updates this row.
        lOrderShipperID = lKey
        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNorm

        Return True
    End Function

    '服务：从数据库中读入对象
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Turns the object into an unsaved copy of a stored row, so the next SaveToDB inserts a
        ' new row with the same content.
        If lKey < 0 Then
            lKey = lOrderShipperID
        End If
        If lKey < 0 Then
            Return False
        End If
        ' If the object already holds that row unedited, nothing is read again. For example, after
        ' loading ID 12 with status Norm, CopyFromDB(12) only sets the ID to -1 and the status to
        ' New and keeps the fields. If the object is Changed, the row is reloaded and the edits
        ' are lost.
        If lKey = lOrderShipperID And lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNorm Then
            lOrderShipperID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
            Return True
        End If
        ' LoadFromDB sets the ID and Norm status, and the lines below replace both with the New
        ' state. On failure LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) = False Then
            Return False
        End If

        lOrderShipperID = (-1)
        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
        Return True
    End Function

    '服务：保存对象到数据库
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty

        Try

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.sysObjStatusNew

                    ' The insert leaves out OrderShipperID; DB_GetInsertID returns the key the
                    ' database assigned.
                    strSQL = GetInsertSQL()
                    lOrderShipperID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Any returned key of 0 or less counts as failure. The ID field then keeps
                    ' that returned value rather than -1, and the status stays New, so a retry
                    ' inserts again.
                    If lOrderShipperID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNorm
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case SysConst.SysObjStatusConstants.sysObjStatusChanged

                    ' The update is aimed at the current lOrderShipperID, and every column is
                    ' written whether or not its property changed.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNorm
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                ' Nothing to write, so True is returned without touching the database.
                Case SysConst.SysObjStatusConstants.sysObjStatusNorm
                    '保存的情况
                    Return True

                Case Else
                    ' Reached for the Deleted status or any value set through ObjStatus outside
                    ' the three handled cases.
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select

        Catch ex As Exception
            ' The status is unchanged after an exception, so calling SaveToDB again repeats the
            ' same insert or update.
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String = String.Empty

        ' As in LoadFromDB, a negative key falls back to the current ID, so Delete() on an unsaved
        ' object fails with a message and no query runs.
        If lKey < 0 Then

            lKey = lOrderShipperID

        End If

        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' This existence check loads the stored row into a second object, so unsaved edits and
        ' the ID and status are not touched by it.
        Dim objChk As New SvcOrderShipper
        objChk.SetService(G_objService)
        If Not objChk.LoadFromDB(lKey) Then
            ' The same message is used whether the row is missing or the read failed; the cause,
            ' if any, goes to the debug log written by LoadDataFromDB.
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The key is an Integer, so it is appended as plain digits.
        strSQL = "Delete From SvcOrderShipper" & " Where OrderShipperID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After deleting its own row the object is emptied and marked New, so saving it
                ' again would insert a new row rather than update the deleted one.
                If lKey = lOrderShipperID Then
                    lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
                    ClearData()
                End If
                ' Deleting a key other than the current ID returns True and leaves this object's
                ' fields, ID and status untouched.
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '从数据库中全部读入数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Try

            Dim H_Table As DataTable
            ' All columns of the matching row are selected and only the first row is read; each
            ' column is picked by name below.
            H_Table = G_objService.DB_ExecSelectSQLTable("Select *" & _
                                               " From SvcOrderShipper" & _
                                               " Where OrderShipperID= " & lKey, False)

            ' A table of Nothing is treated the same as a missing row, and the caller then clears
            ' the object.
            If H_Table Is Nothing Then
                Return False

            End If

            If H_Table.Rows.Count() = 0 Then
                Return False
            Else
                ' Fields are assigned one after another, so an exception partway through leaves
                ' earlier fields overwritten. LoadFromDB then clears everything because False is
                ' returned. A column name missing from the table raises an exception that ends in
                ' the same way.
                strConsigneeNo = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ConsigneeNo"))
                strShipper = G_objService.SB_MyTrim(H_Table.Rows(0).Item("Shipper"))
                strConsignee = G_objService.SB_MyTrim(H_Table.Rows(0).Item("Consignee"))
                strNotifier = G_objService.SB_MyTrim(H_Table.Rows(0).Item("Notifier"))
                ' CInt narrows whatever SB_MyVal returns. A value outside the Integer range raises
                ' an OverflowException, which the Catch below turns into False.
                lAsignType = CInt(G_objService.SB_MyVal(H_Table.Rows(0).Item("AsignType")))
                strBLAgent = G_objService.SB_MyTrim(H_Table.Rows(0).Item("BLAgent"))
                strShipperNo = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ShipperNo"))
                strNotifierNo = G_objService.SB_MyTrim(H_Table.Rows(0).Item("NotifierNo"))
                strConsigneePerson = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ConsigneePerson"))
                strConsigneeTel = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ConsigneeTel"))
                strConsigneeTax = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ConsigneeTax"))
                strNotifier2 = G_objService.SB_MyTrim(H_Table.Rows(0).Item("Notifier2"))
                strShipperTel = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ShipperTel"))
                strShipperFax = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ShipperFax"))
                strShipperPersonNo = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ShipperPersonNo"))
                strMark = G_objService.SB_MyTrim(H_Table.Rows(0).Item("Mark"))
                strCargoName = G_objService.SB_MyTrim(H_Table.Rows(0).Item("CargoName"))
                strActConsigneeNo = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ActConsigneeNo"))
                strActShipperNo = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ActShipperNo"))

                strShipperAddress = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ShipperAddress"))
                strConsigneeAddress = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ConsigneeAddress"))
                strNotifierAddress = G_objService.SB_MyTrim(H_Table.Rows(0).Item("NotifierAddress"))
                strActShipperAddress = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ActShipperAddress"))
                strActConsigneeAddress = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ActConsigneeAddress"))
                strActNotifierAddress = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ActNotifierAddress"))
                strActNotifierNo = G_objService.SB_MyTrim(H_Table.Rows(0).Item("ActNotifierNo"))
            End If

            Return True

        Catch ex As Exception
            ' Load errors go to the debug log, not to strErrorMsg, so ErrorMessage does not report
            ' why a load failed.
            G_objService.Sys_WriteDebug("SvcOrderShipper.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds an update that writes all 26 data columns from the fields, using the current ID in
    ''' the Where clause. SaveToDB runs it when the status is Changed.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcOrderShipper Set "

        strSQL = strSQL & "ConsigneeNo ='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "Shipper ='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "Consignee ='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "Notifier ='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        ' AsignType is an Integer, so it is concatenated without quotes; every other column is
        ' passed through SB_FormatSQLString and wrapped in single quotes.
        strSQL = strSQL & "AsignType =" & lAsignType & ","
        strSQL = strSQL & "BLAgent ='" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strSQL = strSQL & "ShipperNo ='" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "NotifierNo ='" & G_objService.SB_FormatSQLString(strNotifierNo) & "',"
        strSQL = strSQL & "ConsigneePerson ='" & G_objService.SB_FormatSQLString(strConsigneePerson) & "',"
        strSQL = strSQL & "ConsigneeTel ='" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
        strSQL = strSQL & "ConsigneeTax ='" & G_objService.SB_FormatSQLString(strConsigneeTax) & "',"
        strSQL = strSQL & "Notifier2 ='" & G_objService.SB_FormatSQLString(strNotifier2) & "',"
        strSQL = strSQL & "ShipperTel ='" & G_objService.SB_FormatSQLString(strShipperTel) & "',"
        strSQL = strSQL & "ShipperFax ='" & G_objService.SB_FormatSQLString(strShipperFax) & "',"
        strSQL = strSQL & "ShipperPersonNo ='" & G_objService.SB_FormatSQLString(strShipperPersonNo) & "',"
        strSQL = strSQL & "Mark ='" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "ActConsigneeNo ='" & G_objService.SB_FormatSQLString(strActConsigneeNo) & "',"
        strSQL = strSQL & "ActShipperNo ='" & G_objService.SB_FormatSQLString(strActShipperNo) & "',"
        strSQL = strSQL & "ShipperAddress ='" & G_objService.SB_FormatSQLString(strShipperAddress) & "',"
        strSQL = strSQL & "ConsigneeAddress ='" & G_objService.SB_FormatSQLString(strConsigneeAddress) & "',"
        strSQL = strSQL & "NotifierAddress ='" & G_objService.SB_FormatSQLString(strNotifierAddress) & "',"
        strSQL = strSQL & "ActShipperAddress ='" & G_objService.SB_FormatSQLString(strActShipperAddress) & "',"
        strSQL = strSQL & "ActConsigneeAddress ='" & G_objService.SB_FormatSQLString(strActConsigneeAddress) & "',"
        strSQL = strSQL & "ActNotifierAddress ='" & G_objService.SB_FormatSQLString(strActNotifierAddress) & "',"
        ' The last assignment has no trailing comma. A new column added after it needs a comma
        ' added to this line.
        strSQL = strSQL & "ActNotifierNo ='" & G_objService.SB_FormatSQLString(strActNotifierNo) & "'"

        ' With an ID of -1 the Where clause matches no row, so the statement changes nothing.
        strSQL = strSQL & " Where OrderShipperID =" & lOrderShipperID

        Return strSQL
    End Function


    ''' <summary>
    ''' Builds the insert used by SaveToDB for New objects. Columns and values match by position, so
    ''' a new field must be added at the same place in both lists. OrderShipperID is left out so the
    ''' database assigns the key.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcOrderShipper ("

        strSQL = strSQL & "ConsigneeNo,"
        strSQL = strSQL & "Shipper,"
        strSQL = strSQL & "Consignee,"
        strSQL = strSQL & "Notifier,"
        strSQL = strSQL & "AsignType,"
        strSQL = strSQL & "BLAgent,"
        strSQL = strSQL & "ShipperNo,"
        strSQL = strSQL & "NotifierNo,"
        strSQL = strSQL & "ConsigneePerson,"
        strSQL = strSQL & "ConsigneeTel,"
        strSQL = strSQL & "ConsigneeTax,"
        strSQL = strSQL & "Notifier2,"
        strSQL = strSQL & "ShipperTel,"
        strSQL = strSQL & "ShipperFax,"
        strSQL = strSQL & "ShipperPersonNo,"
        strSQL = strSQL & "Mark,"
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "ActConsigneeNo,"
        strSQL = strSQL & "ActShipperNo,"

        strSQL = strSQL & "ShipperAddress,"
        strSQL = strSQL & "ConsigneeAddress,"
        strSQL = strSQL & "NotifierAddress,"
        strSQL = strSQL & "ActShipperAddress,"
        strSQL = strSQL & "ActConsigneeAddress,"
        strSQL = strSQL & "ActNotifierAddress,"
        strSQL = strSQL & "ActNotifierNo"

        ' The value list below must keep the order of the column list above: value one goes to
        ' ConsigneeNo, the fifth to AsignType, and so on.
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        ' Unquoted numeric value, matching the AsignType column fifth in the list.
        strSQL = strSQL & lAsignType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneePerson) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeTax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActConsigneeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActShipperNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifierAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActShipperAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActConsigneeAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActNotifierAddress) & "',"
        ' As in the column list, the last value has no trailing comma before the closing
        ' parenthesis.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActNotifierNo) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    '服务：清除对象数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Clearing always returns the object to the New state, whatever it was before. This is why
        ' Delete and a failed LoadFromDB both leave an object that would be inserted on the next
        ' save.
        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew


        ' The ID is reset to -1, the value that LoadFromDB, CopyFromDB and Delete treat as "no
        ' stored row".
        lOrderShipperID = (-1)
        ' Strings are reset to "" rather than Nothing, so the setter comparisons and
        ' SB_FormatSQLString calls always get a string built here.
        strConsigneeNo = ""
        strShipper = ""
        strConsignee = ""
        strNotifier = ""
        lAsignType = 0
        strBLAgent = ""
        strShipperNo = ""
        strNotifierNo = ""
        strConsigneePerson = ""
        strConsigneeTel = ""
        strConsigneeTax = ""
        strNotifier2 = ""
        strShipperTel = ""
        strShipperFax = ""
        strShipperPersonNo = ""
        strMark = ""
        strCargoName = ""
        strActConsigneeNo = ""
        strActShipperNo = ""

        strShipperAddress = ""
        strConsigneeAddress = ""
        strNotifierAddress = ""
        strActShipperAddress = ""
        strActConsigneeAddress = ""
        strActNotifierAddress = ""
        strActNotifierNo = ""
    End Sub

    Private Sub SetDefaultNew()

        ' The constructor's only step; it relies on ClearData to set the New status and the -1 ID.
        ClearData()

    End Sub
    '改变对象状态
    Private Sub ChangeObjStatus()
        ' Only Norm moves to Changed. New stays New, so edits made before the first save still
        ' lead to an insert. Changed stays Changed, and Deleted stays Deleted, so SaveToDB keeps
        ' rejecting a Deleted object even after edits.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.sysObjStatusNew

            Case SysConst.SysObjStatusConstants.sysObjStatusChanged

            Case SysConst.SysObjStatusConstants.sysObjStatusNorm
                lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusChanged

            Case SysConst.SysObjStatusConstants.sysObjStatusDeleted

        End Select

    End Sub
End Class
'end namespace
