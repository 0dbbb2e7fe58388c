' Holds the persistence side of a stock-fee item: numbered unit-price and fee-total pairs (19
' through 31), a description and a pallet ID, plus load, copy, save and delete against the
' WMSOPStkFeeMakeItem table through G_objService. Each setter reports a real change through
' ChangeObjStatus. lObjStatus is the shared state that drives the rest: LoadFromDB sets it to
' OBJ_READY, CopyFromDB to OBJ_NEW, and SaveToDB inserts for OBJ_NEW, updates for OBJ_MODIFY and
' does nothing for OBJ_READY. Every operation returns a Boolean and leaves its reason in
' strErrorMsg, and each one needs G_objService to report a live database connection.
Imports CalvoBex
Imports CalvoBex.SysConst

Partial Public Class WMSOPStkFeeMakeItem
    Inherits CalvoBex.SysBaseCargo

#Region "GET/SET"

    ''' <summary>
    ''' Each numbered setter calls ChangeObjStatus only when the new value differs from the stored
    ''' one. Assigning 5.00 to a field that already holds 5.00 leaves the status alone, so a save
    ''' after such an assignment needs no database write.
    ''' </summary>
    Public Property UnitPriCost19() As Decimal
        Get
            Return cUnitPriCost19
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost19 <> Value Then
                cUnitPriCost19 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same compare-then-mark rule as UnitPriCost19. SaveToDB runs CacuTotal before
    ''' building its SQL, so whatever that routine sets is what gets written.
    ''' </summary>
    Public Property FeeTotalCost19() As Decimal
        Get
            Return cFeeTotalCost19
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost19 <> Value Then
                cFeeTotalCost19 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost20() As Decimal
        Get
            Return cUnitPriCost20
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost20 <> Value Then
                cUnitPriCost20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost20() As Decimal
        Get
            Return cFeeTotalCost20
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost20 <> Value Then
                cFeeTotalCost20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost21() As Decimal
        Get
            Return cUnitPriCost21
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost21 <> Value Then
                cUnitPriCost21 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost21() As Decimal
        Get
            Return cFeeTotalCost21
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost21 <> Value Then
                cFeeTotalCost21 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost22() As Decimal
        Get
            Return cUnitPriCost22
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost22 <> Value Then
                cUnitPriCost22 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost22() As Decimal
        Get
            Return cFeeTotalCost22
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost22 <> Value Then
                cFeeTotalCost22 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost23() As Decimal
        Get
            Return cUnitPriCost23
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost23 <> Value Then
                cUnitPriCost23 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost23() As Decimal
        Get
            Return cFeeTotalCost23
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost23 <> Value Then
                cFeeTotalCost23 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost24() As Decimal
        Get
            Return cUnitPriCost24
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost24 <> Value Then
                cUnitPriCost24 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost24() As Decimal
        Get
            Return cFeeTotalCost24
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost24 <> Value Then
                cFeeTotalCost24 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost25() As Decimal
        Get
            Return cUnitPriCost25
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost25 <> Value Then
                cUnitPriCost25 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost25() As Decimal
        Get
            Return cFeeTotalCost25
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost25 <> Value Then
                cFeeTotalCost25 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost26() As Decimal
        Get
            Return cUnitPriCost26
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost26 <> Value Then
                cUnitPriCost26 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost26() As Decimal
        Get
            Return cFeeTotalCost26
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost26 <> Value Then
                cFeeTotalCost26 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost27() As Decimal
        Get
            Return cUnitPriCost27
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost27 <> Value Then
                cUnitPriCost27 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost27() As Decimal
        Get
            Return cFeeTotalCost27
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost27 <> Value Then
                cFeeTotalCost27 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost28() As Decimal
        Get
            Return cUnitPriCost28
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost28 <> Value Then
                cUnitPriCost28 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost28() As Decimal
        Get
            Return cFeeTotalCost28
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost28 <> Value Then
                cFeeTotalCost28 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost29() As Decimal
        Get
            Return cUnitPriCost29
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost29 <> Value Then
                cUnitPriCost29 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost29() As Decimal
        Get
            Return cFeeTotalCost29
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost29 <> Value Then
                cFeeTotalCost29 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost30() As Decimal
        Get
            Return cUnitPriCost30
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost30 <> Value Then
                cUnitPriCost30 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost30() As Decimal
        Get
            Return cFeeTotalCost30
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost30 <> Value Then
                cFeeTotalCost30 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Pair 31 is the last numbered pair and uses the same change-detection rule as the others.
    ''' </summary>
    Public Property UnitPriCost31() As Decimal
        Get
            Return cUnitPriCost31
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost31 <> Value Then
                cUnitPriCost31 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost31() As Decimal
        Get
            Return cFeeTotalCost31
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost31 <> Value Then
                cFeeTotalCost31 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Changing the text goes through the same ChangeObjStatus path as the numeric fields.
    ''' </summary>
    Public Property FeeItemDesc() As String
        Get
            Return strFeeItemDesc
        End Get
        Set(ByVal Value As String)
            If strFeeItemDesc <> Value Then
                strFeeItemDesc = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as an Integer, and an equal value leaves the status untouched.
    ''' </summary>
    Public Property PalletID() As Integer
        Get
            Return lPalletID
        End Get
        Set(ByVal Value As Integer)
            If lPalletID <> Value Then
                lPalletID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' A key of -1 or any other negative value means "reload the current row". With
    ''' lStkFeeMakeItemID = 42, LoadFromDB() reads row 42, while LoadFromDB(7) reads row 7 and makes
    ''' 7 the object's ID. If both the argument and the stored ID are negative, it returns False at
    ''' once without clearing data or setting a message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A runtime error raised inside LoadDataFromDB also lands in ErrorHandler, so the object
        ' is cleared in that case as well.
        On Error GoTo ErrorHandler

        Dim bFlag As Boolean
        Dim bRet As Boolean
        If lKey < 0 Then
            lKey = lStkFeeMakeItemID
        End If
        If lKey < 0 Then
            Return (False)
        End If

        bRet = False

        If G_objService.DB_IsConnect() Then
            bFlag = LoadDataFromDB(lKey)
            If bFlag Then
                ' The ID is adopted only after a successful read, so a failed load never points
                ' the object at a row it does not hold.
                Me.lStkFeeMakeItemID = lKey
                bRet = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Only this path marks the object OBJ_READY. Every failure goes through ErrorHandler and
        ' returns False.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_READY
        Return (bRet)


ErrorHandler:
        ' Clears the fields after a failed load so that half-filled data is not mistaken for a
        ' loaded row, then appends the runtime error text to any message already set.
        Call ClearData(False)

        strErrorMsg = strErrorMsg & ErrorToString()
        Return (False)

    End Function

    ''' <summary>
    ''' Loads a row as a template for a new record. CopyFromDB(42) fills the fields from row 42,
    ''' sets the ID to -1 and the status to OBJ_NEW, so a later SaveToDB inserts a new row instead
    ''' of updating row 42.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lStkFeeMakeItemID
        End If
        If lKey < 0 Then
            Return (False)
        End If
        ' If the same row is already loaded and unchanged, no database read happens. As on the
        ' reload path, the ID is cleared and the status becomes OBJ_NEW.
        If ((lKey = lStkFeeMakeItemID) And (lObjStatus = SysConst.SysObjStatusConstants.OBJ_READY)) Then
            lStkFeeMakeItemID = -1
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            Return (True)
        End If
        ' LoadFromDB sets the status to OBJ_READY and the ID to the key. Both are overwritten here
        ' so the copy counts as unsaved. On failure, LoadFromDB has already cleared the fields.
        If LoadFromDB(lKey) Then
            lStkFeeMakeItemID = -1
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            Return (True)
        Else
            Return (False)
        End If


    End Function

    ''' <summary>
    ''' The branch taken depends on lObjStatus. OBJ_NEW inserts and OBJ_MODIFY updates, and both run
    ''' CacuTotal first. OBJ_READY returns True with no write, and any other status is an error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler

        Dim strSql As String
        Dim bRet As Boolean

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.OBJ_NEW
                    Call CacuTotal()
                    strSql = GetInsertSQL()
                    ' The new key comes from DB_GetInsertID. A result of 0 or less counts as a
                    ' failed insert: the status stays OBJ_NEW and the returned value stays in
                    ' lStkFeeMakeItemID.
                    lStkFeeMakeItemID = G_objService.DB_GetInsertID(strSql, False)
                    If lStkFeeMakeItemID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_READY
                        bRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysObjStatusConstants.OBJ_MODIFY
                    Call CacuTotal()
                    strSql = GetUpdateSQL()
                    ' After a failed update the status stays OBJ_MODIFY, so the caller can retry
                    ' the save.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_READY
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.OBJ_READY
                    bRet = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Return (bRet)

' Unlike LoadFromDB, this path keeps the in-memory values, so a failed save loses no edits.
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return (False)

    End Function

    ''' <summary>
    ''' A negative key falls back to the current ID. The row is loaded into this object before
    ''' anything else, because the guard below reads lStkFeeMakeID as it stands after
    ''' LoadDataFromDB.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        Dim strSql As String
        If lKey < 0 Then
            lKey = lStkFeeMakeItemID
        End If
        ' If the row cannot be loaded, the method returns immediately with a fixed message. No
        ' runtime error text is added, and the connection is not checked.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "请输入编号!"
            Return (False)
        End If
        Dim bRet As Boolean
        bRet = False
        If G_objService.DB_IsConnect() Then
            ' The parent fee record is loaded through the same service. If its OverFlag is above
            ' zero, deletion is refused. If the parent does not load, or the parent ID is 0 or
            ' less, deletion goes ahead.
            If Me.lStkFeeMakeID > 0 Then
                Dim mstkfeemake As New Fennoza.AWWMSMain.WMSOPStkFeeMake
                mstkfeemake.SetService(G_objService)
                If mstkfeemake.LoadFromDB(Me.lStkFeeMakeID) Then
                    If mstkfeemake.OverFlag > 0 Then
                        strErrorMsg = "已经生成财务费用，不可删除!!"
                        Return (False)
                    End If
                End If
            End If
            ' lKey is an Integer, so only a number can be joined into this statement.
            strSql = "Delete From WMSOPStkFeeMakeItem Where StkFeeMakeItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' On success the object is marked OBJ_NEW and then cleared, so it can be reused
                ' for a new record. A later SaveToDB would take the insert branch.
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            bRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Call ClearData(False)
        Return (bRet)

' Appends the runtime error description to the message. This path is reached after a failed
' DELETE, a missing connection or a runtime error.
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return (False)

    End Function

End Class
