' Holds one stock-fee item row: paired Decimal cost slots numbered 11 to 31 (a unit price and a
' fee total per slot), a warehouse number, and the database plumbing to load, copy, save and
' delete that row through G_objService. Every property setter calls ChangeObjStatus only when the
' value really changes, and lObjStatus drives persistence. LoadFromDB marks the object DIRTY,
' meaning it matches the stored row. SaveToDB inserts when NEW, updates when MODIFIED and does
' nothing when DIRTY. CopyFromDB loads a row but resets it to NEW with key -1, so the next save
' inserts a duplicate, and Delete refuses when the parent WMSOPStkFeeMake has a positive OverFlag.
Option Strict Off
Option Explicit On

Partial Public Class WMSOPStkFeeMakeItem
	Inherits CalvoBex.SysBaseCargo


    ''' <summary>
    ''' Every cost property from here to slot 31 follows one pattern: the getter returns the backing
    ''' field, and the setter writes and calls ChangeObjStatus only when the new value differs, so
    ''' assigning the current value leaves lObjStatus untouched.
    ''' </summary>
    Public Property UnitPriCost11() As Decimal
        Get
            UnitPriCost11 = cUnitPriCost11
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is exact, so 1.50 and 1.5 count as equal and do not mark the
            ' object changed.
            If cUnitPriCost11 <> Value Then
                cUnitPriCost11 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The fee total for slot 11 is stored as given; nothing in this property recomputes it from
    ''' UnitPriCost11.
    ''' </summary>
    Public Property FeeTotalCost11() As Decimal
        Get
            FeeTotalCost11 = cFeeTotalCost11
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost11 <> Value Then
                cFeeTotalCost11 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost12() As Decimal
        Get
            UnitPriCost12 = cUnitPriCost12
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost12 <> Value Then
                cUnitPriCost12 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost12() As Decimal
        Get
            FeeTotalCost12 = cFeeTotalCost12
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost12 <> Value Then
                cFeeTotalCost12 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost13() As Decimal
        Get
            UnitPriCost13 = cUnitPriCost13
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost13 <> Value Then
                cUnitPriCost13 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost13() As Decimal
        Get
            FeeTotalCost13 = cFeeTotalCost13
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost13 <> Value Then
                cFeeTotalCost13 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost14() As Decimal
        Get
            UnitPriCost14 = cUnitPriCost14
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost14 <> Value Then
                cUnitPriCost14 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost14() As Decimal
        Get
            FeeTotalCost14 = cFeeTotalCost14
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost14 <> Value Then
                cFeeTotalCost14 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost15() As Decimal
        Get
            UnitPriCost15 = cUnitPriCost15
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost15 <> Value Then
                cUnitPriCost15 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost15() As Decimal
        Get
            FeeTotalCost15 = cFeeTotalCost15
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost15 <> Value Then
                cFeeTotalCost15 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The slots run without gaps from 11 to 31, each with one UnitPriCost and one FeeTotalCost, so
    ''' adding a slot means adding both properties and their backing fields together.
    ''' </summary>
    Public Property UnitPriCost16() As Decimal
        Get
            UnitPriCost16 = cUnitPriCost16
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost16 <> Value Then
                cUnitPriCost16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost16() As Decimal
        Get
            FeeTotalCost16 = cFeeTotalCost16
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost16 <> Value Then
                cFeeTotalCost16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost17() As Decimal
        Get
            UnitPriCost17 = cUnitPriCost17
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost17 <> Value Then
                cUnitPriCost17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost17() As Decimal
        Get
            FeeTotalCost17 = cFeeTotalCost17
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost17 <> Value Then
                cFeeTotalCost17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost18() As Decimal
        Get
            UnitPriCost18 = cUnitPriCost18
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost18 <> Value Then
                cUnitPriCost18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost18() As Decimal
        Get
            FeeTotalCost18 = cFeeTotalCost18
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost18 <> Value Then
                cFeeTotalCost18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost19() As Decimal
        Get
            UnitPriCost19 = cUnitPriCost19
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost19 <> Value Then
                cUnitPriCost19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost19() As Decimal
        Get
            FeeTotalCost19 = cFeeTotalCost19
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost19 <> Value Then
                cFeeTotalCost19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost20() As Decimal
        Get
            UnitPriCost20 = cUnitPriCost20
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost20 <> Value Then
                cUnitPriCost20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost20() As Decimal
        Get
            FeeTotalCost20 = cFeeTotalCost20
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost20 <> Value Then
                cFeeTotalCost20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost21() As Decimal
        Get
            UnitPriCost21 = cUnitPriCost21
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost21 <> Value Then
                cUnitPriCost21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost21() As Decimal
        Get
            FeeTotalCost21 = cFeeTotalCost21
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost21 <> Value Then
                cFeeTotalCost21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost22() As Decimal
        Get
            UnitPriCost22 = cUnitPriCost22
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost22 <> Value Then
                cUnitPriCost22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost22() As Decimal
        Get
            FeeTotalCost22 = cFeeTotalCost22
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost22 <> Value Then
                cFeeTotalCost22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost23() As Decimal
        Get
            UnitPriCost23 = cUnitPriCost23
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost23 <> Value Then
                cUnitPriCost23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost23() As Decimal
        Get
            FeeTotalCost23 = cFeeTotalCost23
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost23 <> Value Then
                cFeeTotalCost23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost24() As Decimal
        Get
            UnitPriCost24 = cUnitPriCost24
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost24 <> Value Then
                cUnitPriCost24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost24() As Decimal
        Get
            FeeTotalCost24 = cFeeTotalCost24
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost24 <> Value Then
                cFeeTotalCost24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost25() As Decimal
        Get
            UnitPriCost25 = cUnitPriCost25
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost25 <> Value Then
                cUnitPriCost25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost25() As Decimal
        Get
            FeeTotalCost25 = cFeeTotalCost25
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost25 <> Value Then
                cFeeTotalCost25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost26() As Decimal
        Get
            UnitPriCost26 = cUnitPriCost26
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost26 <> Value Then
                cUnitPriCost26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost26() As Decimal
        Get
            FeeTotalCost26 = cFeeTotalCost26
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost26 <> Value Then
                cFeeTotalCost26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost27() As Decimal
        Get
            UnitPriCost27 = cUnitPriCost27
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost27 <> Value Then
                cUnitPriCost27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost27() As Decimal
        Get
            FeeTotalCost27 = cFeeTotalCost27
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost27 <> Value Then
                cFeeTotalCost27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost28() As Decimal
        Get
            UnitPriCost28 = cUnitPriCost28
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost28 <> Value Then
                cUnitPriCost28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost28() As Decimal
        Get
            FeeTotalCost28 = cFeeTotalCost28
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost28 <> Value Then
                cFeeTotalCost28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost29() As Decimal
        Get
            UnitPriCost29 = cUnitPriCost29
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost29 <> Value Then
                cUnitPriCost29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost29() As Decimal
        Get
            FeeTotalCost29 = cFeeTotalCost29
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost29 <> Value Then
                cFeeTotalCost29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost30() As Decimal
        Get
            UnitPriCost30 = cUnitPriCost30
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost30 <> Value Then
                cUnitPriCost30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost30() As Decimal
        Get
            FeeTotalCost30 = cFeeTotalCost30
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost30 <> Value Then
                cFeeTotalCost30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Slot 31 is the last slot.
    ''' </summary>
    Public Property UnitPriCost31() As Decimal
        Get
            UnitPriCost31 = cUnitPriCost31
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost31 <> Value Then
                cUnitPriCost31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTotalCost31() As Decimal
        Get
            FeeTotalCost31 = cFeeTotalCost31
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost31 <> Value Then
                cFeeTotalCost31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' WareHouseNo uses VB string inequality, which treats Nothing and an empty string as equal, so
    ''' switching between them does not call ChangeObjStatus.
    ''' </summary>
    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative lKey, including the default -1, means reload the row this object already points
    ''' at.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim blnError As Boolean

        If lKey < 0 Then
            lKey = lStkFeeMakeItemID
        End If
        ' With no usable key the function exits with Boolean's default False and leaves
        ' strErrorMsg and the current data unchanged.
        If lKey < 0 Then
            Exit Function
        End If

        ' Despite its name, blnError holds the success result: it becomes True only after the row
        ' is read.
        blnError = False

        If G_objService.DB_IsConnect Then
            ' A failed read jumps to the handler, which wipes the fields through ClearData, so
            ' callers never see a half-loaded object.
            If LoadDataFromDB(lKey) = False Then GoTo ErrorHandler
            ' The key is adopted only after a successful read, so a failed load never leaves the
            ' object pointing at a row it does not hold.
            lStkFeeMakeItemID = lKey
            blnError = True
        Else
            strErrorMsg = ("没有数据库联结!")
            GoTo ErrorHandler
        End If

        ' DIRTY marks the fields as matching the stored row; SaveToDB treats this status as
        ' nothing to write until a setter changes it.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SSTATUS_DIRTY

        LoadFromDB = blnError
        Exit Function

' The handler is reached by explicit GoTo as well as by runtime errors. It appends the text of any
' pending runtime error to the message set before the jump.
ErrorHandler:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    ''' <summary>
    ''' Turns this object into an unsaved copy of a stored row. On success the key is -1 and the
    ''' status is NEW, so SaveToDB will insert a new row with the copied values instead of updating
    ''' the source.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lStkFeeMakeItemID
        End If

        ' Fails quietly when neither the argument nor the current key is usable; no error message
        ' is set.
        If lKey < 0 Then

            CopyFromDB = False

        ElseIf lKey = lStkFeeMakeItemID _
              And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SSTATUS_DIRTY Then

            ' This object already holds that row unchanged, so no reread is needed. As on the
            ' reload path, the key is dropped and the status flips to NEW.
            lStkFeeMakeItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SSTATUS_NEW
            CopyFromDB = True

        ElseIf LoadFromDB(lKey) Then

            lStkFeeMakeItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SSTATUS_NEW

            CopyFromDB = True

        Else

            ' Reached only when LoadFromDB failed; its handler has already cleared the fields and
            ' filled strErrorMsg.
            CopyFromDB = False

        End If

    End Function

    ''' <summary>
    ''' Writes pending changes according to lObjStatus and returns True when the object ends in sync
    ''' with the database. Example: a fresh object (NEW) is inserted and becomes DIRTY, and a second
    ''' call without changes hits the DIRTY case and touches nothing.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        Dim strSql As String

        If G_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SSTATUS_NEW
                    ' CacuTotal runs before GetInsertSQL, so whatever it updates is part of the
                    ' inserted statement. The update branch repeats the same order.
                    CacuTotal()

                    strSql = GetInsertSQL()

                    ' The returned ID replaces the key even on failure. A result of 0 or less is
                    ' treated as a failed insert while the status stays NEW.
                    lStkFeeMakeItemID = G_objService.DB_GetInsertID(strSql, False)

                    If lStkFeeMakeItemID > 0 Then
                        ' After a successful insert the object holds its new key and counts as in
                        ' sync, so later setter changes lead to the MODIFIED update path.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SSTATUS_DIRTY
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SSTATUS_MODIFIED
                    CacuTotal()

                    strSql = GetUpdateSQL()

                    ' The update statement comes from GetUpdateSQL and is assumed to target the
                    ' current key; the status moves back to DIRTY only when the database reports
                    ' success.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SSTATUS_DIRTY
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If

                ' Nothing has changed since the last load or save, so success is returned without
                ' contacting the database again.
                Case CalvoBex.SysConst.SysObjStatusConstants.SSTATUS_DIRTY
                    SaveToDB = True

                ' Any status other than NEW, MODIFIED or DIRTY is rejected rather than silently
                ' ignored.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler

        End If
        Exit Function

' Unlike LoadFromDB, this handler keeps the fields and status, so the caller can correct the
' problem and call SaveToDB again.
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes one stored row, by default the current one. The row is re-read first so its parent
    ''' link can be checked; on success the object is cleared and left in NEW status.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim bDeleted As Boolean
        Dim strSql As String
        Dim objStkFeeMake As WMSOPStkFeeMake
        If lKey < 0 Then
            lKey = lStkFeeMakeItemID
        End If

        ' Reloading overwrites any unsaved edits with the stored values and fills lStkFeeMakeID
        ' for the parent check below. A missing row ends the call with False before any connection
        ' test.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bDeleted = False

        If G_objService.DB_IsConnect Then

            ' Only a positive parent ID is checked. If the parent cannot be loaded, the check is
            ' skipped and deletion goes ahead.
            If lStkFeeMakeID > 0 Then
                objStkFeeMake = New WMSOPStkFeeMake
                objStkFeeMake.SetService(G_objService)
                If objStkFeeMake.LoadFromDB(lStkFeeMakeID) Then
                    ' A parent with OverFlag above zero blocks deletion. The message says
                    ' financial fees have already been generated, and the item stays loaded in
                    ' memory.
                    If objStkFeeMake.OverFlag > 0 Then
                        strErrorMsg = "已经生成财务费用，不可删除!!"
                        Return False
                    End If
                End If
            End If


            ' The key is an Integer, so it is concatenated straight into the statement text; for
            ' example, key 42 yields a condition of StkFeeMakeItemID= 42.
            strSql = "Delete From WMSOPStkFeeMakeItem Where StkFeeMakeItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' With the row gone, NEW status means a later SaveToDB would insert these values
                ' again instead of updating a missing row.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SSTATUS_NEW
                bDeleted = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If

            bDeleted = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' After a successful delete the fields are reset, so the object no longer shows the
        ' removed row's values.
        ClearData(False)
        Delete = bDeleted
        Exit Function

' Errors leave the reloaded data in place, so the object reflects the stored row even though
' deletion failed.
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

End Class
