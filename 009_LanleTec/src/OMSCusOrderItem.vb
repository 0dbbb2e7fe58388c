' Holds one row of the OMSCusOrderItem table in memory and moves it to and from the database
' through the service object stored by SetService. Each property setter marks an item that was
' already saved as modified. SaveToDB then picks INSERT, UPDATE or nothing by that status.
' LoadFromDB and CopyFromDB fill the fields through LoadDataFromDB, and Delete removes the row by
' its key. SetService must succeed before any load, save or delete, because every database call
' goes through G_objService.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
''' <summary>
''' Apart from OMSOrderItemID and ObjStatus, every property setter feeds ChangeObjStatus. The status
''' it keeps is the only thing SaveToDB reads to choose between inserting a new row and updating an
''' existing one.
''' </summary>
Public Class OMSCusOrderItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Life-cycle state of the item. ClearData sets it to New, SaveToDB sets it to Saved, and
    ''' LoadFromDB sets it to Modified. Setters move it from Saved to Modified.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Text of the last failure from SaveToDB or Delete. Successful calls do not reset it, so it is
    ''' only meaningful right after a call returns False.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. A value of -1 means no row: ClearData and CopyFromDB set it, and
    ''' LoadFromDB and Delete reject it when no key is passed.
    ''' </summary>
    Private lOMSOrderItemID As Integer
    ''' <summary>
    ''' ClearData resets this to -1 rather than 0, and it is written into the SQL unquoted as a
    ''' plain number.
    ''' </summary>
    Private lOMSOrderID As Integer
    Private strCargoNo As String
    Private strHSCODE As String
    Private lOrderQty As Integer
    Private lShippedQty As Integer
    Private lNoTransQty As Integer
    Private cOrderWT As Decimal
    Private cOrderVol As Decimal
    Private lUnitType As Integer
    Private strCargoName As String
    Private strGRemarks As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private cUnitPrice As Decimal
    Private cAmount As Decimal
    Private cOrderNetWT As Decimal
    Private lBatch As Integer
    Private dtProductionDate As Date
    Private dtExpiryDate As Date
    ''' <summary>
    ''' Like OMSOrderID, this is reset to -1, not 0, by ClearData.
    ''' </summary>
    Private lOMSLSOrderID As Integer
    Private strPOSONo As String
    Private lOutQty As Integer
    Private cOutWT As Decimal
    Private cOutVol As Decimal
    Private strDNSNNo As String
    Private strOrgCountryNo As String
    Private strUNMark As String
    Private strCargoNameE As String
    Private strMatnrNo As String
    Private cRalUnitPrice As Decimal
    Private cRalQty As Decimal
    Private cPerUnitPrice As Decimal
    Private cPerTotalAmount As Decimal
    Private lCurrencyType As Integer
    Private strUNo As String
    Private strPackageNo As String
    Private strclassNo As String


    ''' <summary>
    ''' A new item starts with every field at its default and status New, so its first SaveToDB
    ''' inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when it reports an open connection. On False the previously stored
    ''' service, if any, stays in place, and later database calls still go through it.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Setting the status directly skips ChangeObjStatus. Forcing Saved makes SaveToDB do nothing,
    ''' and forcing New makes it insert again even if the key is set.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal newValue As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> newValue Then
                lObjStatus = newValue
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read-only view of strErrorMsg. Callers check it after a method returns False.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so changing the key alone
    ''' does not mark the item modified. Setting a key and then calling LoadFromDB() loads that row.
    ''' </summary>
    Public Property OMSOrderItemID() As Integer
        Get
            OMSOrderItemID = lOMSOrderItemID
        End Get
        Set(ByVal newValue As Integer)
            lOMSOrderItemID = newValue
        End Set
    End Property
    Public Property OMSOrderID() As Integer
        Get
            OMSOrderID = lOMSOrderID
        End Get
        Set(ByVal newValue As Integer)
            ' Assigning the same value does nothing. Only a real change can turn a Saved item into
            ' Modified. The same guard appears in every property below.
            If lOMSOrderID <> newValue Then
                lOMSOrderID = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoNo() As String
        Get
            CargoNo = strCargoNo
        End Get
        Set(ByVal newValue As String)
            ' VB string comparison treats Nothing as equal to an empty string, so assigning
            ' Nothing when the field is empty counts as no change and does not alter the status.
            If strCargoNo <> newValue Then
                strCargoNo = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HSCODE() As String
        Get
            HSCODE = strHSCODE
        End Get
        Set(ByVal newValue As String)
            If strHSCODE <> newValue Then
                strHSCODE = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderQty() As Integer
        Get
            OrderQty = lOrderQty
        End Get
        Set(ByVal newValue As Integer)
            If lOrderQty <> newValue Then
                lOrderQty = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShippedQty() As Integer
        Get
            ShippedQty = lShippedQty
        End Get
        Set(ByVal newValue As Integer)
            If lShippedQty <> newValue Then
                lShippedQty = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property NoTransQty() As Integer
        Get
            NoTransQty = lNoTransQty
        End Get
        Set(ByVal newValue As Integer)
            If lNoTransQty <> newValue Then
                lNoTransQty = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderWT() As Decimal
        Get
            OrderWT = cOrderWT
        End Get
        Set(ByVal newValue As Decimal)
            If cOrderWT <> newValue Then
                cOrderWT = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderVol() As Decimal
        Get
            OrderVol = cOrderVol
        End Get
        Set(ByVal newValue As Decimal)
            If cOrderVol <> newValue Then
                cOrderVol = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitType() As Integer
        Get
            UnitType = lUnitType
        End Get
        Set(ByVal newValue As Integer)
            If lUnitType <> newValue Then
                lUnitType = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoName() As String
        Get
            CargoName = strCargoName
        End Get
        Set(ByVal newValue As String)
            If strCargoName <> newValue Then
                strCargoName = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property GRemarks() As String
        Get
            GRemarks = strGRemarks
        End Get
        Set(ByVal newValue As String)
            If strGRemarks <> newValue Then
                strGRemarks = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Dates compare by full value including time. ClearData and a fresh item use 1900-01-01
    ''' 00:00:00 as the empty date.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal newValue As Date)
            If dtMakingDate <> newValue Then
                dtMakingDate = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal newValue As String)
            If strMakingPersonNo <> newValue Then
                strMakingPersonNo = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' SaveToDB does not stamp this or LatestPersonNo. Callers must set them before saving if they
    ''' should change.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal newValue As Date)
            If dtLatestDate <> newValue Then
                dtLatestDate = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal newValue As String)
            If strLatestPersonNo <> newValue Then
                strLatestPersonNo = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal newValue As Decimal)
            If cUnitPrice <> newValue Then
                cUnitPrice = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' No property derives this from UnitPrice and OrderQty. Each value is stored and saved exactly
    ''' as assigned.
    ''' </summary>
    Public Property Amount() As Decimal
        Get
            Amount = cAmount
        End Get
        Set(ByVal newValue As Decimal)
            If cAmount <> newValue Then
                cAmount = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderNetWT() As Decimal
        Get
            OrderNetWT = cOrderNetWT
        End Get
        Set(ByVal newValue As Decimal)
            If cOrderNetWT <> newValue Then
                cOrderNetWT = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Batch() As Integer
        Get
            Batch = lBatch
        End Get
        Set(ByVal newValue As Integer)
            If lBatch <> newValue Then
                lBatch = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProductionDate() As Date
        Get
            ProductionDate = dtProductionDate
        End Get
        Set(ByVal newValue As Date)
            If dtProductionDate <> newValue Then
                dtProductionDate = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpiryDate() As Date
        Get
            ExpiryDate = dtExpiryDate
        End Get
        Set(ByVal newValue As Date)
            If dtExpiryDate <> newValue Then
                dtExpiryDate = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OMSLSOrderID() As Integer
        Get
            OMSLSOrderID = lOMSLSOrderID
        End Get
        Set(ByVal newValue As Integer)
            If lOMSLSOrderID <> newValue Then
                lOMSLSOrderID = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property POSONo() As String
        Get
            POSONo = strPOSONo
        End Get
        Set(ByVal newValue As String)
            If strPOSONo <> newValue Then
                strPOSONo = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutQty() As Integer
        Get
            OutQty = lOutQty
        End Get
        Set(ByVal newValue As Integer)
            If lOutQty <> newValue Then
                lOutQty = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT() As Decimal
        Get
            OutWT = cOutWT
        End Get
        Set(ByVal newValue As Decimal)
            If cOutWT <> newValue Then
                cOutWT = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutVol() As Decimal
        Get
            OutVol = cOutVol
        End Get
        Set(ByVal newValue As Decimal)
            If cOutVol <> newValue Then
                cOutVol = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DNSNNo() As String
        Get
            DNSNNo = strDNSNNo
        End Get
        Set(ByVal newValue As String)
            If strDNSNNo <> newValue Then
                strDNSNNo = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrgCountryNo() As String
        Get
            OrgCountryNo = strOrgCountryNo
        End Get
        Set(ByVal newValue As String)
            If strOrgCountryNo <> newValue Then
                strOrgCountryNo = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UNMark() As String
        Get
            UNMark = strUNMark
        End Get
        Set(ByVal newValue As String)
            If strUNMark <> newValue Then
                strUNMark = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoNameE() As String
        Get
            CargoNameE = strCargoNameE
        End Get
        Set(ByVal newValue As String)
            If strCargoNameE <> newValue Then
                strCargoNameE = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MatnrNo() As String
        Get
            MatnrNo = strMatnrNo
        End Get
        Set(ByVal newValue As String)
            If strMatnrNo <> newValue Then
                strMatnrNo = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RalUnitPrice() As Decimal
        Get
            RalUnitPrice = cRalUnitPrice
        End Get
        Set(ByVal newValue As Decimal)
            If cRalUnitPrice <> newValue Then
                cRalUnitPrice = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike OrderQty, this quantity is Decimal, so fractional values are kept and written
    ''' unquoted into the SQL.
    ''' </summary>
    Public Property RalQty() As Decimal
        Get
            RalQty = cRalQty
        End Get
        Set(ByVal newValue As Decimal)
            If cRalQty <> newValue Then
                cRalQty = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PerUnitPrice() As Decimal
        Get
            PerUnitPrice = cPerUnitPrice
        End Get
        Set(ByVal newValue As Decimal)
            If cPerUnitPrice <> newValue Then
                cPerUnitPrice = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PerTotalAmount() As Decimal
        Get
            PerTotalAmount = cPerTotalAmount
        End Get
        Set(ByVal newValue As Decimal)
            If cPerTotalAmount <> newValue Then
                cPerTotalAmount = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CurrencyType() As Integer
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal newValue As Integer)
            If lCurrencyType <> newValue Then
                lCurrencyType = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UNo() As String
        Get
            UNo = strUNo
        End Get
        Set(ByVal newValue As String)
            If strUNo <> newValue Then
                strUNo = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PackageNo() As String
        Get
            PackageNo = strPackageNo
        End Get
        Set(ByVal newValue As String)
            If strPackageNo <> newValue Then
                strPackageNo = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Last column in both generated statements. A new column added after it needs the trailing
    ''' comma moved in GetUpdateSQL and GetInsertSQL.
    ''' </summary>
    Public Property classNo() As String
        Get
            classNo = strclassNo
        End Get
        Set(ByVal newValue As String)
            If strclassNo <> newValue Then
                strclassNo = newValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads the row with the given key, or the current key when called with no argument. On
    ''' success the key is kept and the status becomes Modified, so a later SaveToDB runs an UPDATE
    ''' even with no edits. On failure every field is cleared.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The default -1 means "use the current key". If that is also -1, as on a new item, the
        ' call fails without touching the database.
        If lKey < 0 Then lKey = lOMSOrderItemID
        If lKey < 0 Then
            Return False
        End If
        If LoadDataFromDB(lKey) Then
            lOMSOrderItemID = lKey
            ' The status is set here, after LoadDataFromDB assigned the fields directly. This
            ' keeps those assignments from passing through the setters.
            lObjStatus = SysObjStatusConstants.C_OS_Modified
            Return True
        Else
            ' ClearData runs with any partly loaded values present and also resets the key and
            ' status. A failed load leaves a blank New item, not the previous data.
            ClearData(False)
            Return False
        End If

    End Function
    ''' <summary>
    ''' Turns the item into an unsaved copy of a stored row: the fields hold that row's values, the
    ''' key becomes -1 and the status New, so the next SaveToDB inserts a duplicate row with a fresh
    ''' key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOMSOrderItemID
        If lKey < 0 Then Return False
        ' If the item is already the saved form of that row, the fields match it and no reload is
        ' needed. As on the reload path, the ID is cleared and the status changes.
        If lKey = lOMSOrderItemID And lObjStatus = SysObjStatusConstants.C_OS_Saved Then
            lOMSOrderItemID = -1
            lObjStatus = SysObjStatusConstants.C_OS_New
            Return True
        End If
        ' When the reload fails, LoadFromDB has already cleared the item, so the result is a blank
        ' New item.
        If LoadFromDB(lKey) = False Then
            Return False
        Else
            ' Clearing the key after a successful load is what stops SaveToDB from updating the
            ' source row.
            lOMSOrderItemID = -1
            lObjStatus = SysObjStatusConstants.C_OS_New
            Return True
        End If
    End Function
    ''' <summary>
    ''' Chooses the statement by status. New runs an INSERT and takes the returned key. Modified
    ''' runs an UPDATE keyed on OMSOrderItemID. Saved returns True without touching the database.
    ''' Any other status, such as UnLoad, fails. Exceptions are caught and their message is kept in
    ''' ErrorMessage.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            Select Case lObjStatus
                Case SysObjStatusConstants.C_OS_New
                    ' The INSERT SQL is built before the call, so it reflects the field values at
                    ' the moment of saving.
                    strSQL = GetInsertSQL()
                    ' The key is overwritten by whatever DB_GetInsertID returns, even on failure.
                    ' A result of 0 leaves the item New with key 0, not -1.
                    lOMSOrderItemID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive key counts as success. This matters because the key fallback
                    ' in LoadFromDB and Delete only rejects negative values.
                    If lOMSOrderItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.C_OS_Saved
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.C_OS_Modified
                    strSQL = GetUpdateSQL()
                    ' The UPDATE is keyed on lOMSOrderItemID. An item with key -1 in Modified
                    ' status sends a statement that matches no row.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.C_OS_Saved
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' A Saved item has no pending changes, so repeated saves are free.
                Case SysObjStatusConstants.C_OS_Saved
                    Return True
                ' Reached for UnLoad or any unknown status. The fields stay untouched and no SQL
                ' runs.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False

            End Select
        Catch ex As Exception
            ' Failures inside the service calls end up here. The status is unchanged, so the same
            ' save can be retried.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Deletes a row by key, defaulting to the current key. The row is first read through
    ''' LoadDataFromDB, so a missing key fails before any DELETE. On success the item is cleared to
    ''' a blank New state.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        If lKey < 0 Then lKey = lOMSOrderItemID

        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' This overwrites the fields with the target row even when lKey differs from the current
        ' key. After a failed DELETE the item holds that row's values, not its earlier ones.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The key is an Integer, so concatenating it yields plain digits. For example, key 42
        ' gives "... Where OMSOrderItemID= 42".
        strSQL = "Delete From OMSCusOrderItem Where OMSOrderItemID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below also sets New and the key to -1. The item can then be filled and
                ' saved as a new row.
                lObjStatus = SysObjStatusConstants.C_OS_New
                ClearData(False)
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
    ''' <summary>
    ''' Reads the row with the given key into the fields, but leaves the key and status alone;
    ''' callers set those. It returns False for no result table, no rows, or an exception. Only the
    ''' first row is used.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim dtTmp As DataTable
        Try
            ' The key is concatenated as digits into the query, so no quoting is involved.
            dtTmp = G_objService.DB_ExecSelectSQLTable("Select * From OMSCusOrderItem Where OMSOrderItemID= " & lKey, False)
            If dtTmp Is Nothing Then Return False
            ' A missing row returns False before any field is assigned. This failure path leaves
            ' the current values intact.
            If dtTmp.Rows.Count = 0 Then
                Return False
            End If
            ' Numeric columns go through SB_MyVal, text through SB_MyTrim and dates through
            ' DB_MyDate. With Option Strict Off their results are narrowed to the Integer,
            ' Decimal, String and Date field types without explicit casts.
            lOMSOrderID = G_objService.SB_MyVal(dtTmp.Rows(0).Item("OMSOrderID"))
            strCargoNo = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("CargoNo"))
            strHSCODE = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("HSCODE"))
            lOrderQty = G_objService.SB_MyVal(dtTmp.Rows(0).Item("OrderQty"))
            lShippedQty = G_objService.SB_MyVal(dtTmp.Rows(0).Item("ShippedQty"))
            lNoTransQty = G_objService.SB_MyVal(dtTmp.Rows(0).Item("NoTransQty"))
            cOrderWT = G_objService.SB_MyVal(dtTmp.Rows(0).Item("OrderWT"))
            cOrderVol = G_objService.SB_MyVal(dtTmp.Rows(0).Item("OrderVol"))
            lUnitType = G_objService.SB_MyVal(dtTmp.Rows(0).Item("UnitType"))
            strCargoName = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("CargoName"))
            strGRemarks = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("GRemarks"))
            ' An exception while reading any later column leaves the fields partly loaded.
            ' LoadFromDB then clears them, but Delete does not.
            dtMakingDate = G_objService.DB_MyDate(dtTmp.Rows(0).Item("MakingDate"))
            strMakingPersonNo = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("MakingPersonNo"))
            dtLatestDate = G_objService.DB_MyDate(dtTmp.Rows(0).Item("LatestDate"))
            strLatestPersonNo = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("LatestPersonNo"))
            cUnitPrice = G_objService.SB_MyVal(dtTmp.Rows(0).Item("UnitPrice"))
            cAmount = G_objService.SB_MyVal(dtTmp.Rows(0).Item("Amount"))
            cOrderNetWT = G_objService.SB_MyVal(dtTmp.Rows(0).Item("OrderNetWT"))
            lBatch = G_objService.SB_MyVal(dtTmp.Rows(0).Item("Batch"))
            dtProductionDate = G_objService.DB_MyDate(dtTmp.Rows(0).Item("ProductionDate"))
            dtExpiryDate = G_objService.DB_MyDate(dtTmp.Rows(0).Item("ExpiryDate"))
            lOMSLSOrderID = G_objService.SB_MyVal(dtTmp.Rows(0).Item("OMSLSOrderID"))
            strPOSONo = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("POSONo"))
            lOutQty = G_objService.SB_MyVal(dtTmp.Rows(0).Item("OutQty"))
            cOutWT = G_objService.SB_MyVal(dtTmp.Rows(0).Item("OutWT"))
            cOutVol = G_objService.SB_MyVal(dtTmp.Rows(0).Item("OutVol"))
            strDNSNNo = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("DNSNNo"))
            strOrgCountryNo = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("OrgCountryNo"))
            strUNMark = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("UNMark"))
            strCargoNameE = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("CargoNameE"))
            strMatnrNo = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("MatnrNo"))
            cRalUnitPrice = G_objService.SB_MyVal(dtTmp.Rows(0).Item("RalUnitPrice"))
            cRalQty = G_objService.SB_MyVal(dtTmp.Rows(0).Item("RalQty"))
            cPerUnitPrice = G_objService.SB_MyVal(dtTmp.Rows(0).Item("PerUnitPrice"))
            cPerTotalAmount = G_objService.SB_MyVal(dtTmp.Rows(0).Item("PerTotalAmount"))
            lCurrencyType = G_objService.SB_MyVal(dtTmp.Rows(0).Item("CurrencyType"))
            strUNo = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("UNo"))
            strPackageNo = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("PackageNo"))
            strclassNo = G_objService.SB_MyTrim(dtTmp.Rows(0).Item("classNo"))
            Return True
        Catch ex As Exception
            ' The error is only logged through the service debug writer. It is not copied to
            ' strErrorMsg, so callers see False with no ErrorMessage from this step.
            G_objService.Sys_WriteDebug("OMSCusOrderItem.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds one UPDATE that writes every column except the key from the current fields. Text is
    ''' escaped by SB_FormatSQLString and wrapped in single quotes, dates are formatted and quoted,
    ''' and numbers are appended unquoted. A new column must be added here, in GetInsertSQL, in
    ''' LoadDataFromDB and in ClearData together.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update OMSCusOrderItem Set "
        strSQL = strSQL & "OMSOrderID =" & lOMSOrderID & ","
        ' Each assignment ends with a comma except the last. For example, CargoNo "A1" gives
        ' "CargoNo ='A1',".
        strSQL = strSQL & "CargoNo ='" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
        strSQL = strSQL & "HSCODE ='" & G_objService.SB_FormatSQLString(strHSCODE) & "',"
        strSQL = strSQL & "OrderQty =" & lOrderQty & ","
        strSQL = strSQL & "ShippedQty =" & lShippedQty & ","
        strSQL = strSQL & "NoTransQty =" & lNoTransQty & ","
        strSQL = strSQL & "OrderWT =" & cOrderWT & ","
        strSQL = strSQL & "OrderVol =" & cOrderVol & ","
        strSQL = strSQL & "UnitType =" & lUnitType & ","
        strSQL = strSQL & "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "GRemarks ='" & G_objService.SB_FormatSQLString(strGRemarks) & "',"
        ' Example: a MakingDate of 2:05:09 PM on 1900-01-01 becomes '1900-01-01 14:05:09'. HH
        ' gives the 24-hour clock.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "UnitPrice =" & cUnitPrice & ","
        strSQL = strSQL & "Amount =" & cAmount & ","
        strSQL = strSQL & "OrderNetWT =" & cOrderNetWT & ","
        strSQL = strSQL & "Batch =" & lBatch & ","
        strSQL = strSQL & "ProductionDate ='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExpiryDate ='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OMSLSOrderID =" & lOMSLSOrderID & ","
        strSQL = strSQL & "POSONo ='" & G_objService.SB_FormatSQLString(strPOSONo) & "',"
        strSQL = strSQL & "OutQty =" & lOutQty & ","
        strSQL = strSQL & "OutWT =" & cOutWT & ","
        strSQL = strSQL & "OutVol =" & cOutVol & ","
        strSQL = strSQL & "DNSNNo ='" & G_objService.SB_FormatSQLString(strDNSNNo) & "',"
        strSQL = strSQL & "OrgCountryNo ='" & G_objService.SB_FormatSQLString(strOrgCountryNo) & "',"
        strSQL = strSQL & "UNMark ='" & G_objService.SB_FormatSQLString(strUNMark) & "',"
        strSQL = strSQL & "CargoNameE ='" & G_objService.SB_FormatSQLString(strCargoNameE) & "',"
        strSQL = strSQL & "MatnrNo ='" & G_objService.SB_FormatSQLString(strMatnrNo) & "',"
        strSQL = strSQL & "RalUnitPrice =" & cRalUnitPrice & ","
        strSQL = strSQL & "RalQty =" & cRalQty & ","
        strSQL = strSQL & "PerUnitPrice =" & cPerUnitPrice & ","
        strSQL = strSQL & "PerTotalAmount =" & cPerTotalAmount & ","
        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
        strSQL = strSQL & "UNo ='" & G_objService.SB_FormatSQLString(strUNo) & "',"
        strSQL = strSQL & "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        ' No trailing comma here, because the WHERE clause follows directly.
        strSQL = strSQL & "classNo ='" & G_objService.SB_FormatSQLString(strclassNo) & "'"
        ' Uses the in-memory key. The UPDATE hits only the row that was loaded or inserted last.
        strSQL = strSQL & " Where OMSOrderItemID =" & lOMSOrderItemID

        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Builds an INSERT for every column except OMSOrderItemID; SaveToDB gets that key back from
    ''' DB_GetInsertID. Quoting and formatting follow GetUpdateSQL. The two lists below must stay in
    ''' the same order and have the same count, 38 columns and 38 values.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column names are listed first, then the values in the same order. Moving one entry
        ' without the other writes values into the wrong columns.
        strSQL = "Insert Into OMSCusOrderItem ("
        strSQL = strSQL & "OMSOrderID,"
        strSQL = strSQL & "CargoNo,"
        strSQL = strSQL & "HSCODE,"
        strSQL = strSQL & "OrderQty,"
        strSQL = strSQL & "ShippedQty,"
        strSQL = strSQL & "NoTransQty,"
        strSQL = strSQL & "OrderWT,"
        strSQL = strSQL & "OrderVol,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "GRemarks,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "Amount,"
        strSQL = strSQL & "OrderNetWT,"
        strSQL = strSQL & "Batch,"
        strSQL = strSQL & "ProductionDate,"
        strSQL = strSQL & "ExpiryDate,"
        strSQL = strSQL & "OMSLSOrderID,"
        strSQL = strSQL & "POSONo,"
        strSQL = strSQL & "OutQty,"
        strSQL = strSQL & "OutWT,"
        strSQL = strSQL & "OutVol,"
        strSQL = strSQL & "DNSNNo,"
        strSQL = strSQL & "OrgCountryNo,"
        strSQL = strSQL & "UNMark,"
        strSQL = strSQL & "CargoNameE,"
        strSQL = strSQL & "MatnrNo,"
        strSQL = strSQL & "RalUnitPrice,"
        strSQL = strSQL & "RalQty,"
        strSQL = strSQL & "PerUnitPrice,"
        strSQL = strSQL & "PerTotalAmount,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "UNo,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "classNo"
        ' From here each value matches, by position, the column named above.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOMSOrderID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHSCODE) & "',"
        strSQL = strSQL & lOrderQty & ","
        strSQL = strSQL & lShippedQty & ","
        strSQL = strSQL & lNoTransQty & ","
        strSQL = strSQL & cOrderWT & ","
        strSQL = strSQL & cOrderVol & ","
        strSQL = strSQL & lUnitType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGRemarks) & "',"
        ' Same "yyyy-MM-dd HH:mm:ss" format as the UPDATE. A cleared date is inserted as
        ' '1900-01-01 00:00:00'.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & cAmount & ","
        strSQL = strSQL & cOrderNetWT & ","
        strSQL = strSQL & lBatch & ","
        strSQL = strSQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOMSLSOrderID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPOSONo) & "',"
        strSQL = strSQL & lOutQty & ","
        strSQL = strSQL & cOutWT & ","
        strSQL = strSQL & cOutVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDNSNNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrgCountryNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNMark) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMatnrNo) & "',"
        strSQL = strSQL & cRalUnitPrice & ","
        strSQL = strSQL & cRalQty & ","
        strSQL = strSQL & cPerUnitPrice & ","
        strSQL = strSQL & cPerTotalAmount & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        ' The closing value has no comma, matching classNo as the last column name.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strclassNo) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets the item to a blank New state, including key -1. SaveToDB after this inserts. The
    ''' optional argument does not change what is reset.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status is set first and directly, so none of the assignments below go through
        ' ChangeObjStatus.
        lObjStatus = SysObjStatusConstants.C_OS_New

        ' The key and the two order references use -1 as "none", while quantities, amounts and
        ' types use 0.
        lOMSOrderItemID = -1
        lOMSOrderID = -1
        strCargoNo = ""
        strHSCODE = ""
        lOrderQty = 0
        lShippedQty = 0
        lNoTransQty = 0
        cOrderWT = 0
        cOrderVol = 0
        lUnitType = 0
        strCargoName = ""
        strGRemarks = ""
        ' With Option Strict Off this string literal is converted to a Date, giving 1900-01-01 at
        ' midnight. This is the empty date used throughout.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        cUnitPrice = 0
        cAmount = 0
        cOrderNetWT = 0
        lBatch = 0
        dtProductionDate = "1900-01-01"
        dtExpiryDate = "1900-01-01"
        lOMSLSOrderID = -1
        strPOSONo = ""
        lOutQty = 0
        cOutWT = 0
        cOutVol = 0
        strDNSNNo = ""
        strOrgCountryNo = ""
        strUNMark = ""
        strCargoNameE = ""
        strMatnrNo = ""
        cRalUnitPrice = 0
        cRalQty = 0
        cPerUnitPrice = 0
        cPerTotalAmount = 0
        lCurrencyType = 0
        strUNo = ""
        strPackageNo = ""
        strclassNo = ""
    End Sub
    ''' <summary>
    ''' Called only from the constructor, so a new item and a cleared item start identically.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Called by setters after a real change. Only Saved moves, to Modified. New stays New so the
    ''' item still inserts, Modified stays as it is, and UnLoad is kept so SaveToDB still refuses
    ''' it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            ' Edits to an unsaved item must not make it Modified, or SaveToDB would try an UPDATE
            ' for a row that does not exist.
            Case SysObjStatusConstants.C_OS_New
            Case SysObjStatusConstants.C_OS_Modified
            ' The only transition made here. It is what makes SaveToDB write the edit back with an
            ' UPDATE.
            Case SysObjStatusConstants.C_OS_Saved
                lObjStatus = SysObjStatusConstants.C_OS_Modified
            ' An UnLoad item stays UnLoad when edited, so SaveToDB still takes its error branch.
            Case SysObjStatusConstants.C_OS_UnLoad
        End Select
    End Sub


End Class
