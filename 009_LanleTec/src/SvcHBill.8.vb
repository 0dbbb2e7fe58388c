' Keeps one SvcHBill row in memory and moves it to and from the database through G_objService,
' building the select, insert, update and delete statements as SQL text. The constructor clears
' every field to blank values with the nObjIsNew status. LoadFromDB fills the fields from a row
' and marks them nObjIsLoad, and any real change made through a property setter then passes
' through ChangeObjStatus to nObjIsAlter. SaveToDB reads that status to choose between
' GetInsertSQL, GetUpdateSQL or no statement at all, and a successful save returns the object to
' nObjIsLoad with HBillID holding the row key. CopyFromDB turns a row into an unsaved duplicate,
' Delete removes a row by key and then clears the object, and the load, save and delete methods
' report failure through a False result and the ErrorMessage text.
Option Strict Off
Option Explicit On

''' <summary>
''' One SvcHBill row held in memory. lObjStatus drives SaveToDB: nObjIsNew inserts, nObjIsAlter
''' updates and nObjIsLoad does nothing. Property setters move a loaded object to nObjIsAlter only
''' when a value actually changes.
''' </summary>
Public Class SvcHBill
	Inherits CalvoBex.SysBaseCargo

	''' <summary>
	''' Changed only by ChangeObjStatus, ClearData, the ObjStatus setter and the load, copy, save
	''' and delete methods.
	''' </summary>
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' The error handlers append to this text rather than replace it.
	''' </summary>
	Private strErrorMsg As String
	''' <summary>
	''' The row key. ClearData sets it to -1, which LoadFromDB, CopyFromDB and Delete read as no
	''' row. It is left out of the insert column list, so a new row's key comes only from
	''' DB_GetInsertID in SaveToDB.
	''' </summary>
	Private lHBillID As Integer
	''' <summary>
	''' From here down to lAirSeaType each field holds the SvcHBill column whose name is the field
	''' name without its type prefix. The prefixes follow the declared types: l for Integer, str for
	''' String, dt for Date and c for Decimal.
	''' </summary>
	Private lOrderBillID As Integer
	Private lOrderCargoNameID As Integer
	Private lOrderCustomID As Integer
	Private lOrderProfitID As Integer
	Private lOrderCustomerID As Integer
	Private lOrderQuantityID As Integer
	Private lOrderSubQtyID As Integer
	Private lOrderAirID As Integer
	Private lOrderShipperID As Integer
	Private lOrderPortID As Integer
	Private lTruckBillID As Integer
	Private lOrderDangerID As Integer
	Private lOrderStockID As Integer
	Private lOrderDisVslvoyageID As Integer
	Private lHBLType As Integer
	Private strMasterCode As String
	Private strMBLCode As String
	Private strBLCode As String
	Private strReferenceCode As String
	Private strHBarCode As String
	Private lHBillPayType As Integer
	Private lHTransModeType As Integer
	Private lHMstPayModeType As Integer
	Private lHSubPayModeType As Integer
	''' <summary>
	''' Date is a value type, so a date field can never be Nothing. An unset date is whatever
	''' ClearData or the last load put there, not an empty value.
	''' </summary>
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private dtLatestDate As Date
	Private strLatestPersonNo As String
	Private lStatusHBillType As Integer
	Private strHBLNote As String
	Private strHBillNote As String
	Private strClassNo As String
	Private lHBLCloseFlag As Integer
	Private dtHBLCloseDate As Date
	Private strHBLClosePersonNo As String
	Private lHBLOverFlag As Integer
	Private dtHBLOverDate As Date
	Private strHBLOverPersonNo As String
	Private lOrderBillIDsBitCount As Integer
	Private lCommitFlag As Integer
	Private dtCommitDate As Date
	Private strCommitPersonNo As String
	Private lGrantFlag As Integer
	Private dtGrantDate As Date
	Private strGrantPersonNo As String
	Private lOrderVslvoyageID As Integer
	Private lHBLInnerType As Integer
	Private strBLManageNote As String
	Private strBLSalesNo As String
	Private strHBLDestination As String
	Private lOrderHBLOpID As Integer
	Private strHBLDestNo As String
	Private lHBLOriCount As Integer
	Private lHBLCopyCount As Integer
	Private strHMstPayModeName As String
	Private strHBLDistributeNo As String
	Private lHBLDeliveryType As Integer
	Private dtIssueDate As Date
	Private strIssuePlaceNo As String
	Private strIssuePlaceName As String
	Private strPayAtPlace As String
	Private strOnBrdVslvoy As String
	Private strOnBrdLoading As String
	Private dtOnBrdDate As Date
	Private lLEACount As Integer
	Private lSEACount As Integer
	''' <summary>
	''' Decimal fields reset to 0, not -1 like the Integer ones, so a cleared Decimal cannot be told
	''' apart from a real zero.
	''' </summary>
	Private cCertifyFlag As Decimal
	Private lHOPType As Integer
	Private lHOPResult As Integer
	Private strHDepNo As String
	Private strHCommitDepNo As String
	Private strHBLConChar As String
	Private dtTrcIssueDODate As Date
	Private dtTrcChangeDODate As Date
	Private dtTrcReleaseDate As Date
	Private strTrcHBadNote As String
	Private lTrcHEDIFlag As Integer
	Private lWebHBLFlag As Integer
	Private dtWebHBLDate As Date
	Private strWebHBLPersonNo As String
	Private dtTrcCustomDate As Date
	Private lHOut1ID As Integer
	Private lHOut2ID As Integer
	Private lHOut3ID As Integer
	Private lOrderCusQtyID As Integer
	Private lEditTimeStamp As Integer
	Private lOrderSeaID As Integer
	Private strUserDefined1 As String
	Private strUserDefined2 As String
	Private strUserDefined3 As String
	Private strUserDefined4 As String
	Private cUserDefined5 As Decimal
	Private cUserDefined6 As Decimal
	Private dtUserDefined7 As Date
	Private dtUserDefined8 As Date
	Private strSignPersonNo As String
	Private dtSignDate As Date
	Private strDepartmentNo As String
	Private strSectionNo As String
	Private strOpNo As String
	Private lImExType As Integer
	Private lAirSeaType As Integer

    ''' <summary>
    ''' The object is blank and nObjIsNew from the start. G_objService is not assigned here;
    ''' SetService is where this class assigns it.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only a connected service is taken. When DB_IsConnect is False the previous G_objService
    ''' stays in place and False is returned. Loading, saving and deleting all go through
    ''' G_objService.
    ''' </summary>
    Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' objSvc must not be Nothing. No error handler guards this method, so reading DB_IsConnect
        ' on Nothing raises straight to the caller.
        If objSvc.DB_IsConnect Then
            ' The object keeps this reference. If the service later loses its connection,
            ' LoadFromDB and SaveToDB each find DB_IsConnect False and return False with an error
            ' text.
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

	''' <summary>
	''' Writing the status goes straight to the field without ChangeObjStatus. A caller can force
	''' nObjIsAlter to get an update, or nObjIsLoad to skip saving.
	''' </summary>
	Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' The comparison only skips a redundant write, and nothing else reacts to the new
			' value. Forcing nObjIsNew on a loaded record, for example, makes the next SaveToDB
			' run an insert with the current values and replace HBillID with the new row's key,
			' leaving the old row in place.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property


    ''' <summary>
    ''' This text accumulates: failures append to it and nothing in this class clears it. Check the
    ''' Boolean result before reading it.
    ''' </summary>
    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' The key is not tracked as an edit, and changing it does not call ChangeObjStatus. It still
    ''' decides which row GetUpdateSQL and Delete target.
    ''' </summary>
    Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            ' A negative value makes LoadFromDB, CopyFromDB and Delete return False when they are
            ' called without a key. On an nObjIsNew record the insert ignores this value, and
            ' SaveToDB then replaces it with the key that DB_GetInsertID returns.
            lHBillID = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning an equal value leaves the status alone, and only a real change calls
    ''' ChangeObjStatus. The other Integer properties follow the same pattern.
    ''' </summary>
    Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example on a loaded record holding 7. Assigning 7 does nothing. Assigning 8 stores it and
    ''' moves the status to nObjIsAlter. Assigning 7 again stores it, but the status stays
    ''' nObjIsAlter because ChangeObjStatus has no path back to nObjIsLoad, so SaveToDB still runs a
    ''' full update.
    ''' </summary>
    Property OrderCargoNameID() As Integer
        Get
            Return lOrderCargoNameID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCargoNameID <> Value Then
                lOrderCargoNameID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' On a fresh object this reads -1 from ClearData. Assigning 0 stores 0 and calls
    ''' ChangeObjStatus, which leaves nObjIsNew alone, so the value goes out with the insert.
    ''' </summary>
    Property OrderCustomID() As Integer
        Get
            Return lOrderCustomID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCustomID <> Value Then
                lOrderCustomID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The status nObjIsDeleted can only come from the ObjStatus setter, because Delete clears the
    ''' object right after setting it. With that status this setter still stores the value but the
    ''' status does not move, and SaveToDB returns False.
    ''' </summary>
    Property OrderProfitID() As Integer
        Get
            Return lOrderProfitID
        End Get
        Set(ByVal Value As Integer)
            If lOrderProfitID <> Value Then
                lOrderProfitID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' No setter checks the connection or writes to the database. A change exists only in this
    ''' object until SaveToDB runs.
    ''' </summary>
    Property OrderCustomerID() As Integer
        Get
            Return lOrderCustomerID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCustomerID <> Value Then
                lOrderCustomerID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' After a failed update the status is still nObjIsAlter. Changes made before the retry are
    ''' included, because GetUpdateSQL reads every field at save time.
    ''' </summary>
    Property OrderQuantityID() As Integer
        Get
            Return lOrderQuantityID
        End Get
        Set(ByVal Value As Integer)
            If lOrderQuantityID <> Value Then
                lOrderQuantityID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderSubQtyID() As Integer
        Get
            Return lOrderSubQtyID
        End Get
        Set(ByVal Value As Integer)
            If lOrderSubQtyID <> Value Then
                lOrderSubQtyID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderAirID() As Integer
        Get
            Return lOrderAirID
        End Get
        Set(ByVal Value As Integer)
            If lOrderAirID <> Value Then
                lOrderAirID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderShipperID() As Integer
        Get
            Return lOrderShipperID
        End Get
        Set(ByVal Value As Integer)
            If lOrderShipperID <> Value Then
                lOrderShipperID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderPortID() As Integer
        Get
            Return lOrderPortID
        End Get
        Set(ByVal Value As Integer)
            If lOrderPortID <> Value Then
                lOrderPortID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TruckBillID() As Integer
        Get
            Return lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID <> Value Then
                lTruckBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderDangerID() As Integer
        Get
            Return lOrderDangerID
        End Get
        Set(ByVal Value As Integer)
            If lOrderDangerID <> Value Then
                lOrderDangerID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderStockID() As Integer
        Get
            Return lOrderStockID
        End Get
        Set(ByVal Value As Integer)
            If lOrderStockID <> Value Then
                lOrderStockID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderDisVslvoyageID() As Integer
        Get
            Return lOrderDisVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            If lOrderDisVslvoyageID <> Value Then
                lOrderDisVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' No range is checked. Any Integer is stored, and a negative one goes into the SQL with its
    ''' sign, for example HBLType =-3,.
    ''' </summary>
    Property HBLType() As Integer
        Get
            Return lHBLType
        End Get
        Set(ByVal Value As Integer)
            If lHBLType <> Value Then
                lHBLType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' VB string comparison treats Nothing and "" as equal. Assigning Nothing over an empty string
    ''' therefore neither stores Nothing nor marks the record changed. The other String properties
    ''' behave the same way.
    ''' </summary>
    Property MasterCode() As String
        Get
            Return strMasterCode
        End Get
        Set(ByVal Value As String)
            If strMasterCode <> Value Then
                strMasterCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing over a non-empty value does compare unequal. It stores Nothing and counts
    ''' as a change.
    ''' </summary>
    Property MBLCode() As String
        Get
            Return strMBLCode
        End Get
        Set(ByVal Value As String)
            If strMBLCode <> Value Then
                strMBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' No length or format check happens here; the value is stored exactly as given.
    ''' </summary>
    Property BLCode() As String
        Get
            Return strBLCode
        End Get
        Set(ByVal Value As String)
            If strBLCode <> Value Then
                strBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property ReferenceCode() As String
        Get
            Return strReferenceCode
        End Get
        Set(ByVal Value As String)
            If strReferenceCode <> Value Then
                strReferenceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBarCode() As String
        Get
            Return strHBarCode
        End Get
        Set(ByVal Value As String)
            If strHBarCode <> Value Then
                strHBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBillPayType() As Integer
        Get
            Return lHBillPayType
        End Get
        Set(ByVal Value As Integer)
            If lHBillPayType <> Value Then
                lHBillPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HTransModeType() As Integer
        Get
            Return lHTransModeType
        End Get
        Set(ByVal Value As Integer)
            If lHTransModeType <> Value Then
                lHTransModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HMstPayModeType() As Integer
        Get
            Return lHMstPayModeType
        End Get
        Set(ByVal Value As Integer)
            If lHMstPayModeType <> Value Then
                lHMstPayModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HSubPayModeType() As Integer
        Get
            Return lHSubPayModeType
        End Get
        Set(ByVal Value As Integer)
            If lHSubPayModeType <> Value Then
                lHSubPayModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date.Compare looks at ticks only. Two dates that differ only in DateTimeKind count as equal
    ''' and leave the value and status unchanged. The other Date properties behave the same way.
    ''' </summary>
    Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtMakingDate, Value) <> 0 Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The SQL text stops at whole seconds. After a save and a reload, the row holds a time without
    ''' the fractional part that was assigned, and assigning the original value again compares
    ''' unequal and marks the record changed.
    ''' </summary>
    Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtLatestDate, Value) <> 0 Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is an ordinary column value, saved like any Integer field. It plays no part in
    ''' lObjStatus or in which statement SaveToDB chooses.
    ''' </summary>
    Property StatusHBillType() As Integer
        Get
            Return lStatusHBillType
        End Get
        Set(ByVal Value As Integer)
            If lStatusHBillType <> Value Then
                lStatusHBillType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLNote() As String
        Get
            Return strHBLNote
        End Get
        Set(ByVal Value As String)
            If strHBLNote <> Value Then
                strHBLNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBillNote() As String
        Get
            Return strHBillNote
        End Get
        Set(ByVal Value As String)
            If strHBillNote <> Value Then
                strHBillNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, date and person number are separate properties. Setting the flag fills neither
    ''' HBLCloseDate nor HBLClosePersonNo, so each must be assigned on its own.
    ''' </summary>
    Property HBLCloseFlag() As Integer
        Get
            Return lHBLCloseFlag
        End Get
        Set(ByVal Value As Integer)
            If lHBLCloseFlag <> Value Then
                lHBLCloseFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLCloseDate() As Date
        Get
            Return dtHBLCloseDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtHBLCloseDate, Value) <> 0 Then
                dtHBLCloseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLClosePersonNo() As String
        Get
            Return strHBLClosePersonNo
        End Get
        Set(ByVal Value As String)
            If strHBLClosePersonNo <> Value Then
                strHBLClosePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLOverFlag() As Integer
        Get
            Return lHBLOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lHBLOverFlag <> Value Then
                lHBLOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLOverDate() As Date
        Get
            Return dtHBLOverDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtHBLOverDate, Value) <> 0 Then
                dtHBLOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLOverPersonNo() As String
        Get
            Return strHBLOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strHBLOverPersonNo <> Value Then
                strHBLOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class derives this value from OrderBillID or any other field. It is stored
    ''' and saved exactly as assigned.
    ''' </summary>
    Property OrderBillIDsBitCount() As Integer
        Get
            Return lOrderBillIDsBitCount
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillIDsBitCount <> Value Then
                lOrderBillIDsBitCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property CommitFlag() As Integer
        Get
            Return lCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lCommitFlag <> Value Then
                lCommitFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property CommitDate() As Date
        Get
            Return dtCommitDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtCommitDate, Value) <> 0 Then
                dtCommitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property CommitPersonNo() As String
        Get
            Return strCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strCommitPersonNo <> Value Then
                strCommitPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property GrantFlag() As Integer
        Get
            Return lGrantFlag
        End Get
        Set(ByVal Value As Integer)
            If lGrantFlag <> Value Then
                lGrantFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property GrantDate() As Date
        Get
            Return dtGrantDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtGrantDate, Value) <> 0 Then
                dtGrantDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property GrantPersonNo() As String
        Get
            Return strGrantPersonNo
        End Get
        Set(ByVal Value As String)
            If strGrantPersonNo <> Value Then
                strGrantPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderVslvoyageID() As Integer
        Get
            Return lOrderVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            If lOrderVslvoyageID <> Value Then
                lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLInnerType() As Integer
        Get
            Return lHBLInnerType
        End Get
        Set(ByVal Value As Integer)
            If lHBLInnerType <> Value Then
                lHBLInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property BLManageNote() As String
        Get
            Return strBLManageNote
        End Get
        Set(ByVal Value As String)
            If strBLManageNote <> Value Then
                strBLManageNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property BLSalesNo() As String
        Get
            Return strBLSalesNo
        End Get
        Set(ByVal Value As String)
            If strBLSalesNo <> Value Then
                strBLSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLDestination() As String
        Get
            Return strHBLDestination
        End Get
        Set(ByVal Value As String)
            If strHBLDestination <> Value Then
                strHBLDestination = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderHBLOpID() As Integer
        Get
            Return lOrderHBLOpID
        End Get
        Set(ByVal Value As Integer)
            If lOrderHBLOpID <> Value Then
                lOrderHBLOpID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLDestNo() As String
        Get
            Return strHBLDestNo
        End Get
        Set(ByVal Value As String)
            If strHBLDestNo <> Value Then
                strHBLDestNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Counts reset to -1 like the IDs, so an unset count reads and saves as -1 rather than 0.
    ''' </summary>
    Property HBLOriCount() As Integer
        Get
            Return lHBLOriCount
        End Get
        Set(ByVal Value As Integer)
            If lHBLOriCount <> Value Then
                lHBLOriCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLCopyCount() As Integer
        Get
            Return lHBLCopyCount
        End Get
        Set(ByVal Value As Integer)
            If lHBLCopyCount <> Value Then
                lHBLCopyCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This name and HMstPayModeType are stored separately, and changing one never updates the
    ''' other.
    ''' </summary>
    Property HMstPayModeName() As String
        Get
            Return strHMstPayModeName
        End Get
        Set(ByVal Value As String)
            If strHMstPayModeName <> Value Then
                strHMstPayModeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLDistributeNo() As String
        Get
            Return strHBLDistributeNo
        End Get
        Set(ByVal Value As String)
            If strHBLDistributeNo <> Value Then
                strHBLDistributeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLDeliveryType() As Integer
        Get
            Return lHBLDeliveryType
        End Get
        Set(ByVal Value As Integer)
            If lHBLDeliveryType <> Value Then
                lHBLDeliveryType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property IssueDate() As Date
        Get
            Return dtIssueDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtIssueDate, Value) <> 0 Then
                dtIssueDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property IssuePlaceNo() As String
        Get
            Return strIssuePlaceNo
        End Get
        Set(ByVal Value As String)
            If strIssuePlaceNo <> Value Then
                strIssuePlaceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property IssuePlaceName() As String
        Get
            Return strIssuePlaceName
        End Get
        Set(ByVal Value As String)
            If strIssuePlaceName <> Value Then
                strIssuePlaceName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property PayAtPlace() As String
        Get
            Return strPayAtPlace
        End Get
        Set(ByVal Value As String)
            If strPayAtPlace <> Value Then
                strPayAtPlace = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OnBrdVslvoy() As String
        Get
            Return strOnBrdVslvoy
        End Get
        Set(ByVal Value As String)
            If strOnBrdVslvoy <> Value Then
                strOnBrdVslvoy = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OnBrdLoading() As String
        Get
            Return strOnBrdLoading
        End Get
        Set(ByVal Value As String)
            If strOnBrdLoading <> Value Then
                strOnBrdLoading = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OnBrdDate() As Date
        Get
            Return dtOnBrdDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtOnBrdDate, Value) <> 0 Then
                dtOnBrdDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property LEACount() As Integer
        Get
            Return lLEACount
        End Get
        Set(ByVal Value As Integer)
            If lLEACount <> Value Then
                lLEACount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property SEACount() As Integer
        Get
            Return lSEACount
        End Get
        Set(ByVal Value As Integer)
            If lSEACount <> Value Then
                lSEACount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal equality ignores scale, so 1.0 and 1.00 compare equal. The stored value and its
    ''' scale are kept and the status does not change.
    ''' </summary>
    Property CertifyFlag() As Decimal
        Get
            Return cCertifyFlag
        End Get
        Set(ByVal Value As Decimal)
            If cCertifyFlag <> Value Then
                cCertifyFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HOPType() As Integer
        Get
            Return lHOPType
        End Get
        Set(ByVal Value As Integer)
            If lHOPType <> Value Then
                lHOPType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HOPResult() As Integer
        Get
            Return lHOPResult
        End Get
        Set(ByVal Value As Integer)
            If lHOPResult <> Value Then
                lHOPResult = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HDepNo() As String
        Get
            Return strHDepNo
        End Get
        Set(ByVal Value As String)
            If strHDepNo <> Value Then
                strHDepNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HCommitDepNo() As String
        Get
            Return strHCommitDepNo
        End Get
        Set(ByVal Value As String)
            If strHCommitDepNo <> Value Then
                strHCommitDepNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBLConChar() As String
        Get
            Return strHBLConChar
        End Get
        Set(ByVal Value As String)
            If strHBLConChar <> Value Then
                strHBLConChar = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TrcIssueDODate() As Date
        Get
            Return dtTrcIssueDODate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtTrcIssueDODate, Value) <> 0 Then
                dtTrcIssueDODate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TrcChangeDODate() As Date
        Get
            Return dtTrcChangeDODate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtTrcChangeDODate, Value) <> 0 Then
                dtTrcChangeDODate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TrcReleaseDate() As Date
        Get
            Return dtTrcReleaseDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtTrcReleaseDate, Value) <> 0 Then
                dtTrcReleaseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TrcHBadNote() As String
        Get
            Return strTrcHBadNote
        End Get
        Set(ByVal Value As String)
            If strTrcHBadNote <> Value Then
                strTrcHBadNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TrcHEDIFlag() As Integer
        Get
            Return lTrcHEDIFlag
        End Get
        Set(ByVal Value As Integer)
            If lTrcHEDIFlag <> Value Then
                lTrcHEDIFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property WebHBLFlag() As Integer
        Get
            Return lWebHBLFlag
        End Get
        Set(ByVal Value As Integer)
            If lWebHBLFlag <> Value Then
                lWebHBLFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property WebHBLDate() As Date
        Get
            Return dtWebHBLDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtWebHBLDate, Value) <> 0 Then
                dtWebHBLDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property WebHBLPersonNo() As String
        Get
            Return strWebHBLPersonNo
        End Get
        Set(ByVal Value As String)
            If strWebHBLPersonNo <> Value Then
                strWebHBLPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TrcCustomDate() As Date
        Get
            Return dtTrcCustomDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtTrcCustomDate, Value) <> 0 Then
                dtTrcCustomDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HOut1ID() As Integer
        Get
            Return lHOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lHOut1ID <> Value Then
                lHOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HOut2ID() As Integer
        Get
            Return lHOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lHOut2ID <> Value Then
                lHOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HOut3ID() As Integer
        Get
            Return lHOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lHOut3ID <> Value Then
                lHOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderCusQtyID() As Integer
        Get
            Return lOrderCusQtyID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCusQtyID <> Value Then
                lOrderCusQtyID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Saved like any other Integer column. The update matches on HBillID only, so this value is
    ''' written but never compared, and assigning a new value counts as an edit like any other
    ''' field.
    ''' </summary>
    Property EditTimeStamp() As Integer
        Get
            Return lEditTimeStamp
        End Get
        Set(ByVal Value As Integer)
            If lEditTimeStamp <> Value Then
                lEditTimeStamp = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderSeaID() As Integer
        Get
            Return lOrderSeaID
        End Get
        Set(ByVal Value As Integer)
            If lOrderSeaID <> Value Then
                lOrderSeaID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property UserDefined1() As String
        Get
            Return strUserDefined1
        End Get
        Set(ByVal Value As String)
            If strUserDefined1 <> Value Then
                strUserDefined1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property UserDefined2() As String
        Get
            Return strUserDefined2
        End Get
        Set(ByVal Value As String)
            If strUserDefined2 <> Value Then
                strUserDefined2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property UserDefined3() As String
        Get
            Return strUserDefined3
        End Get
        Set(ByVal Value As String)
            If strUserDefined3 <> Value Then
                strUserDefined3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property UserDefined4() As String
        Get
            Return strUserDefined4
        End Get
        Set(ByVal Value As String)
            If strUserDefined4 <> Value Then
                strUserDefined4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property UserDefined5() As Decimal
        Get
            Return cUserDefined5
        End Get
        Set(ByVal Value As Decimal)
            If cUserDefined5 <> Value Then
                cUserDefined5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property UserDefined6() As Decimal
        Get
            Return cUserDefined6
        End Get
        Set(ByVal Value As Decimal)
            If cUserDefined6 <> Value Then
                cUserDefined6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property UserDefined7() As Date
        Get
            Return dtUserDefined7
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtUserDefined7, Value) <> 0 Then
                dtUserDefined7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property UserDefined8() As Date
        Get
            Return dtUserDefined8
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtUserDefined8, Value) <> 0 Then
                dtUserDefined8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property SignPersonNo() As String
        Get
            Return strSignPersonNo
        End Get
        Set(ByVal Value As String)
            If strSignPersonNo <> Value Then
                strSignPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property SignDate() As Date
        Get
            Return dtSignDate
        End Get
        Set(ByVal Value As Date)
            If Date.Compare(dtSignDate, Value) <> 0 Then
                dtSignDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OpNo() As String
        Get
            Return strOpNo
        End Get
        Set(ByVal Value As String)
            If strOpNo <> Value Then
                strOpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the last column in both SQL builders. A column added after it changes where the
    ''' final comma falls in each list.
    ''' </summary>
    Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row with the given key into this object and makes it the record this object stands
    ''' for. It returns True only when the connection check passes and LoadDataFromDB finds and
    ''' reads the row; HBillID then equals the key and the status is nObjIsLoad. The current status
    ''' is not checked first, so a record in nObjIsAlter loses its unsaved changes.
    ''' </summary>
    Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Only exceptions raised by this method's own statements, such as the DB_IsConnect call,
        ' reach this handler. LoadDataFromDB has its own handler and reports its failures as a
        ' False result, which takes the Else branch below.
        On Error GoTo LoadFromDB_Error

        ' The default of -1 means use this object's own HBillID. If that is also negative, as on a
        ' cleared or unsaved record, nothing is read and False is returned with no error text.
        If lKey < 0 Then
            lKey = lHBillID
        End If
        If lKey < 0 Then Return False

        ' From here on every early exit returns False, because the result is set True only after a
        ' successful read.
        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' When LoadDataFromDB fails partway through reading, it also returns False, with the
            ' error text appended. The fields read before the failing column then already hold the
            ' new row's values, while HBillID and the status are unchanged.
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB leaves the key alone, so it is set here. Loading a different key
                ' switches this object to that row for later updates and deletes.
                lHBillID = lKey
                LoadFromDB = True
            Else
                ' With no matching row the result is False with no error text. The fields keep
                ' their previous values, because LoadDataFromDB assigns nothing when the recordset
                ' is at EOF.
                Exit Function
            End If
        Else
            ' A fixed message is assigned rather than appended, so text from earlier failures is
            ' replaced. The fields are left as they were.
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' This is set only after a successful read, so setters from here on move the object to
        ' nObjIsAlter.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.nObjIsLoad

        ' This exit keeps the success path from running into the handler below, which would clear
        ' the record just loaded.
        Exit Function

LoadFromDB_Error:

        ClearData()
        ' A failure resets every field, leaving the object as nObjIsNew with HBillID -1, and then
        ' appends the error text.
        strErrorMsg = strErrorMsg & Err.Description

    End Function

    ''' <summary>
    ''' Turns this object into an unsaved duplicate of a row, so the next SaveToDB inserts it as a
    ''' new row. There is no error handler here; failures inside LoadFromDB are handled there and
    ''' come back as False.
    ''' </summary>
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The same key rule as LoadFromDB applies: -1 means this object's ID, and a negative
        ' result returns False.
        If lKey < 0 Then
            lKey = lHBillID
        End If

        If lKey < 0 Then Return False

        ' This shortcut copies the record already in memory without reading the database, and the
        ' current values become the copy. As on the reload path, lHBillID drops to -1. Only an
        ' unedited loaded object takes this path. In nObjIsAlter the row is reread below and unsaved
        ' edits are lost.
        If (lKey = lHBillID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.nObjIsLoad) Then
            lHBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.nObjIsNew
            Return True
        End If

        If LoadFromDB(lKey) Then
            ' -1 marks the record as unsaved. Together with nObjIsNew, the next SaveToDB inserts a
            ' new row instead of updating the source row.
            lHBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.nObjIsNew
            Return True
        End If

        ' LoadFromDB returned False. On a missing row or with no connection, the object keeps its
        ' previous values, ID and status. An exception inside LoadFromDB has already cleared it to
        ' a blank nObjIsNew record.
        Return False
    End Function

    ''' <summary>
    ''' Writes the record according to its status and returns True when the database accepted it or
    ''' there was nothing to write. A typical cycle: a new object saves through GetInsertSQL and
    ''' DB_GetInsertID returns 57, so HBillID becomes 57 and the status nObjIsLoad. A later setter
    ''' change moves it to nObjIsAlter, the next save runs the update ending in Where HBillID =57,
    ''' and the status is nObjIsLoad again.
    ''' </summary>
    Function SaveToDB() As Boolean
        Dim strSQL As String

        ' Exceptions raised while building or running either statement land in the handler.
        ' GetInsertSQL and GetUpdateSQL have no handlers of their own and report through this
        ' result. The status is not changed on that path.
        On Error GoTo SaveToDB_Error

        ' The connection is checked before any SQL is composed, because both builders call
        ' G_objService for every string column.
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.nObjIsNew
                    ' The insert text is rebuilt on every call from the current fields. A retry
                    ' after a failed insert therefore sends any values changed in between.
                    strSQL = GetInsertSQL()
                    ' HBillID is not in the insert column list, so the new ID comes back from
                    ' DB_GetInsertID. It replaces lHBillID even when the insert fails, and in that
                    ' case lHBillID holds the returned value of zero or less.
                    lHBillID = G_objService.DB_GetInsertID(strSQL, False)

                    ' Only a positive ID counts as a successful insert.
                    If lHBillID > 0 Then
                        ' The record now matches its row. Later setter changes move it to
                        ' nObjIsAlter, and the next save becomes an update of this key.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.nObjIsLoad
                        Return True
                    Else
                        ' The status stays nObjIsNew, so calling SaveToDB again tries another
                        ' insert with the same values. If the returned value was 0, LoadFromDB and
                        ' Delete called without a key now use key 0, because only negative keys
                        ' are refused.
                        strErrorMsg = "新增数据错误!"
                        Exit Function
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.nObjIsAlter
                    ' Every column is written, not just the changed ones, and the row is matched
                    ' on HBillID alone. The object must therefore hold the full record, which
                    ' normally comes from LoadFromDB.
                    strSQL = GetUpdateSQL()
                    ' On failure the status stays nObjIsAlter, so the same update can be retried.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' With nObjIsLoad set here, a second SaveToDB with no edits in between
                        ' runs no statement.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.nObjIsLoad
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Exit Function
                    End If

                ' Nothing has been edited since the last load or save, so no statement is run and
                ' the call still counts as success.
                Case CalvoBex.SysConst.SysObjStatusConstants.nObjIsLoad
                    Return True

                ' nObjIsDeleted, and any other status, cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Exit Function

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        Exit Function

SaveToDB_Error:

        ' strErrorMsg is never cleared in this class, so each failure appends to earlier text. The
        ' function then returns False.
        strErrorMsg = strErrorMsg & Err.Description
    End Function

    ''' <summary>
    ''' Removes the row with the given key and, on success, clears this object to a blank nObjIsNew
    ''' record. It returns True only when the row was found, the connection check passed and the
    ''' delete statement succeeded.
    ''' </summary>
    Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        ' An exception raised here leaves the result at its default of False and appends
        ' Err.Description.
        On Error GoTo Delete_Error

        If lKey < 0 Then
            lKey = lHBillID
        End If

        ' The -1 default falls back to this object's ID. A negative result stops before any
        ' database access, with an error message.
        If lKey < 0 Then
            Delete = False
            ' The explicit False matches the default result, and the message replaces any earlier
            ' text.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' Reading the row first confirms it exists. It also loads that row's values into this
        ' object, overwriting every field it held, even when lKey is not this object's own ID, so
        ' the key follows them. A missing row leaves the result False.
        If Not LoadDataFromDB(lKey) Then
            ' This fixed text replaces whatever LoadDataFromDB appended for an exception, so after
            ' a failed read ErrorMessage shows only this message.
            strErrorMsg = "LoadDataFromDB错误!"
            Exit Function
        End If
        ' Setting the key matters on the failure paths below. If the connection check or the
        ' delete fails, the object is left holding row lKey as its own record, with its status as
        ' it was before the call.
        lHBillID = lKey

        ' The row is read before this check, so the check guards only the delete statement itself.
        If G_objService.DB_IsConnect Then
            ' lKey is an Integer, so a key of 42 yields the text Delete From SvcHBill Where
            ' HBillID= 42.
            strSQL = "Delete From SvcHBill Where HBillID= " & lKey
            ' A False result leaves the row loaded and the status unchanged, so the object can
            ' still be saved or the delete retried.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.nObjIsDeleted
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Exit Function
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' ClearData resets lObjStatus to nObjIsNew and HBillID to -1. The nObjIsDeleted set above
        ' therefore does not survive a successful delete, and the object afterwards reads as a
        ' blank new record.
        ClearData()

        Exit Function

Delete_Error:

        ' For an exception raised before the delete succeeded, the result stays at its default of
        ' False. The fields keep the row read by LoadDataFromDB if that read had completed.
        strErrorMsg = strErrorMsg & Err.Description
    End Function

    ''' <summary>
    ''' Fills every field from the SvcHBill row with the given ID. It does not touch lHBillID or
    ''' lObjStatus; callers set those.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Stays Nothing if DB_ExecSelectSQL raises. The handler checks for that before closing.
        Dim rsTemp As ADODB.Recordset

        On Error GoTo LoadDataFromDB_Error

        ' lKey is an Integer, so the concatenated text is only digits with an optional minus sign.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From SvcHBill Where HBillID= " & lKey, False)

        ' At EOF no field is assigned, so the object keeps whatever it held before.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            ' Closed here because Exit Function skips the Close at the end of the method.
            rsTemp.Close()
            Exit Function
        Else
            ' The result is set True before the column reads, so the handler must reset it to
            ' False when any read fails.
            LoadDataFromDB = True
        End If

        ' Column names must match the table exactly, and a missing column raises an error here.
        ' Integer and Decimal columns go through SB_MyVal, strings through SB_MyTrim and dates
        ' through DB_MyDate.
        lOrderBillID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
        ' With Option Strict Off, whatever SB_MyVal returns is converted to each field's type on
        ' assignment. A value that does not fit an Integer raises an overflow, and the handler
        ' below takes over.
        lOrderCargoNameID = G_objService.SB_MyVal(rsTemp.Fields("OrderCargoNameID").Value)
        lOrderCustomID = G_objService.SB_MyVal(rsTemp.Fields("OrderCustomID").Value)
        lOrderProfitID = G_objService.SB_MyVal(rsTemp.Fields("OrderProfitID").Value)
        lOrderCustomerID = G_objService.SB_MyVal(rsTemp.Fields("OrderCustomerID").Value)
        lOrderQuantityID = G_objService.SB_MyVal(rsTemp.Fields("OrderQuantityID").Value)
        lOrderSubQtyID = G_objService.SB_MyVal(rsTemp.Fields("OrderSubQtyID").Value)
        lOrderAirID = G_objService.SB_MyVal(rsTemp.Fields("OrderAirID").Value)
        lOrderShipperID = G_objService.SB_MyVal(rsTemp.Fields("OrderShipperID").Value)
        lOrderPortID = G_objService.SB_MyVal(rsTemp.Fields("OrderPortID").Value)
        lTruckBillID = G_objService.SB_MyVal(rsTemp.Fields("TruckBillID").Value)
        lOrderDangerID = G_objService.SB_MyVal(rsTemp.Fields("OrderDangerID").Value)
        lOrderStockID = G_objService.SB_MyVal(rsTemp.Fields("OrderStockID").Value)
        lOrderDisVslvoyageID = G_objService.SB_MyVal(rsTemp.Fields("OrderDisVslvoyageID").Value)
        lHBLType = G_objService.SB_MyVal(rsTemp.Fields("HBLType").Value)
        strMasterCode = G_objService.SB_MyTrim(rsTemp.Fields("MasterCode").Value)
        strMBLCode = G_objService.SB_MyTrim(rsTemp.Fields("MBLCode").Value)
        strBLCode = G_objService.SB_MyTrim(rsTemp.Fields("BLCode").Value)
        strReferenceCode = G_objService.SB_MyTrim(rsTemp.Fields("ReferenceCode").Value)
        strHBarCode = G_objService.SB_MyTrim(rsTemp.Fields("HBarCode").Value)
        lHBillPayType = G_objService.SB_MyVal(rsTemp.Fields("HBillPayType").Value)
        lHTransModeType = G_objService.SB_MyVal(rsTemp.Fields("HTransModeType").Value)
        lHMstPayModeType = G_objService.SB_MyVal(rsTemp.Fields("HMstPayModeType").Value)
        lHSubPayModeType = G_objService.SB_MyVal(rsTemp.Fields("HSubPayModeType").Value)
        ' The result lands in a Date field, which cannot hold Nothing. Whatever DB_MyDate returns
        ' for an empty column becomes the stored date.
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTemp.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("LatestPersonNo").Value)
        lStatusHBillType = G_objService.SB_MyVal(rsTemp.Fields("StatusHBillType").Value)
        strHBLNote = G_objService.SB_MyTrim(rsTemp.Fields("HBLNote").Value)
        strHBillNote = G_objService.SB_MyTrim(rsTemp.Fields("HBillNote").Value)
        strClassNo = G_objService.SB_MyTrim(rsTemp.Fields("ClassNo").Value)
        lHBLCloseFlag = G_objService.SB_MyVal(rsTemp.Fields("HBLCloseFlag").Value)
        dtHBLCloseDate = G_objService.DB_MyDate(rsTemp.Fields("HBLCloseDate").Value)
        strHBLClosePersonNo = G_objService.SB_MyTrim(rsTemp.Fields("HBLClosePersonNo").Value)
        lHBLOverFlag = G_objService.SB_MyVal(rsTemp.Fields("HBLOverFlag").Value)
        dtHBLOverDate = G_objService.DB_MyDate(rsTemp.Fields("HBLOverDate").Value)
        strHBLOverPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("HBLOverPersonNo").Value)
        lOrderBillIDsBitCount = G_objService.SB_MyVal(rsTemp.Fields("OrderBillIDsBitCount").Value)
        lCommitFlag = G_objService.SB_MyVal(rsTemp.Fields("CommitFlag").Value)
        dtCommitDate = G_objService.DB_MyDate(rsTemp.Fields("CommitDate").Value)
        strCommitPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("CommitPersonNo").Value)
        lGrantFlag = G_objService.SB_MyVal(rsTemp.Fields("GrantFlag").Value)
        dtGrantDate = G_objService.DB_MyDate(rsTemp.Fields("GrantDate").Value)
        strGrantPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("GrantPersonNo").Value)
        lOrderVslvoyageID = G_objService.SB_MyVal(rsTemp.Fields("OrderVslvoyageID").Value)
        lHBLInnerType = G_objService.SB_MyVal(rsTemp.Fields("HBLInnerType").Value)
        strBLManageNote = G_objService.SB_MyTrim(rsTemp.Fields("BLManageNote").Value)
        strBLSalesNo = G_objService.SB_MyTrim(rsTemp.Fields("BLSalesNo").Value)
        strHBLDestination = G_objService.SB_MyTrim(rsTemp.Fields("HBLDestination").Value)
        lOrderHBLOpID = G_objService.SB_MyVal(rsTemp.Fields("OrderHBLOpID").Value)
        strHBLDestNo = G_objService.SB_MyTrim(rsTemp.Fields("HBLDestNo").Value)
        lHBLOriCount = G_objService.SB_MyVal(rsTemp.Fields("HBLOriCount").Value)
        lHBLCopyCount = G_objService.SB_MyVal(rsTemp.Fields("HBLCopyCount").Value)
        strHMstPayModeName = G_objService.SB_MyTrim(rsTemp.Fields("HMstPayModeName").Value)
        strHBLDistributeNo = G_objService.SB_MyTrim(rsTemp.Fields("HBLDistributeNo").Value)
        lHBLDeliveryType = G_objService.SB_MyVal(rsTemp.Fields("HBLDeliveryType").Value)
        dtIssueDate = G_objService.DB_MyDate(rsTemp.Fields("IssueDate").Value)
        strIssuePlaceNo = G_objService.SB_MyTrim(rsTemp.Fields("IssuePlaceNo").Value)
        strIssuePlaceName = G_objService.SB_MyTrim(rsTemp.Fields("IssuePlaceName").Value)
        strPayAtPlace = G_objService.SB_MyTrim(rsTemp.Fields("PayAtPlace").Value)
        strOnBrdVslvoy = G_objService.SB_MyTrim(rsTemp.Fields("OnBrdVslvoy").Value)
        strOnBrdLoading = G_objService.SB_MyTrim(rsTemp.Fields("OnBrdLoading").Value)
        dtOnBrdDate = G_objService.DB_MyDate(rsTemp.Fields("OnBrdDate").Value)
        lLEACount = G_objService.SB_MyVal(rsTemp.Fields("LEACount").Value)
        lSEACount = G_objService.SB_MyVal(rsTemp.Fields("SEACount").Value)
        ' CertifyFlag is a Decimal field but is read through SB_MyVal like the Integer columns, as
        ' UserDefined5 and UserDefined6 are.
        cCertifyFlag = G_objService.SB_MyVal(rsTemp.Fields("CertifyFlag").Value)
        lHOPType = G_objService.SB_MyVal(rsTemp.Fields("HOPType").Value)
        lHOPResult = G_objService.SB_MyVal(rsTemp.Fields("HOPResult").Value)
        strHDepNo = G_objService.SB_MyTrim(rsTemp.Fields("HDepNo").Value)
        strHCommitDepNo = G_objService.SB_MyTrim(rsTemp.Fields("HCommitDepNo").Value)
        strHBLConChar = G_objService.SB_MyTrim(rsTemp.Fields("HBLConChar").Value)
        dtTrcIssueDODate = G_objService.DB_MyDate(rsTemp.Fields("TrcIssueDODate").Value)
        dtTrcChangeDODate = G_objService.DB_MyDate(rsTemp.Fields("TrcChangeDODate").Value)
        dtTrcReleaseDate = G_objService.DB_MyDate(rsTemp.Fields("TrcReleaseDate").Value)
        strTrcHBadNote = G_objService.SB_MyTrim(rsTemp.Fields("TrcHBadNote").Value)
        lTrcHEDIFlag = G_objService.SB_MyVal(rsTemp.Fields("TrcHEDIFlag").Value)
        lWebHBLFlag = G_objService.SB_MyVal(rsTemp.Fields("WebHBLFlag").Value)
        dtWebHBLDate = G_objService.DB_MyDate(rsTemp.Fields("WebHBLDate").Value)
        strWebHBLPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("WebHBLPersonNo").Value)
        dtTrcCustomDate = G_objService.DB_MyDate(rsTemp.Fields("TrcCustomDate").Value)
        lHOut1ID = G_objService.SB_MyVal(rsTemp.Fields("HOut1ID").Value)
        lHOut2ID = G_objService.SB_MyVal(rsTemp.Fields("HOut2ID").Value)
        lHOut3ID = G_objService.SB_MyVal(rsTemp.Fields("HOut3ID").Value)
        lOrderCusQtyID = G_objService.SB_MyVal(rsTemp.Fields("OrderCusQtyID").Value)
        lEditTimeStamp = G_objService.SB_MyVal(rsTemp.Fields("EditTimeStamp").Value)
        lOrderSeaID = G_objService.SB_MyVal(rsTemp.Fields("OrderSeaID").Value)
        strUserDefined1 = G_objService.SB_MyTrim(rsTemp.Fields("UserDefined1").Value)
        strUserDefined2 = G_objService.SB_MyTrim(rsTemp.Fields("UserDefined2").Value)
        strUserDefined3 = G_objService.SB_MyTrim(rsTemp.Fields("UserDefined3").Value)
        strUserDefined4 = G_objService.SB_MyTrim(rsTemp.Fields("UserDefined4").Value)
        cUserDefined5 = G_objService.SB_MyVal(rsTemp.Fields("UserDefined5").Value)
        cUserDefined6 = G_objService.SB_MyVal(rsTemp.Fields("UserDefined6").Value)
        dtUserDefined7 = G_objService.DB_MyDate(rsTemp.Fields("UserDefined7").Value)
        dtUserDefined8 = G_objService.DB_MyDate(rsTemp.Fields("UserDefined8").Value)
        strSignPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("SignPersonNo").Value)
        dtSignDate = G_objService.DB_MyDate(rsTemp.Fields("SignDate").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rsTemp.Fields("SectionNo").Value)
        strOpNo = G_objService.SB_MyTrim(rsTemp.Fields("OpNo").Value)
        lImExType = G_objService.SB_MyVal(rsTemp.Fields("ImExType").Value)
        lAirSeaType = G_objService.SB_MyVal(rsTemp.Fields("AirSeaType").Value)
        ' The recordset is closed here only on the success path. The EOF branch and the handler
        ' close it on theirs.
        rsTemp.Close()
        Exit Function

LoadDataFromDB_Error:

        ' Fields assigned before the failing column keep their new values, and nothing is rolled
        ' back. For example, an error at the HBLType column leaves OrderBillID through
        ' OrderDisVslvoyageID from the new row and every later field as it was before the call.
        LoadDataFromDB = False
        strErrorMsg = strErrorMsg & Err.Description
        If Not rsTemp Is Nothing Then
            ' State is a bit mask, so the open bit is tested with And, and Close is called only on
            ' a recordset that is still open.
            If (rsTemp.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsTemp.Close()
        End If
    End Function

    ''' <summary>
    ''' Builds one Update statement that rewrites every column of the row identified by lHBillID.
    ''' Strings are quoted and passed through SB_FormatSQLString. Dates are written as text such as
    ''' '1900-01-01 00:00:00'. Integers and decimals are concatenated unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' The values come straight from the fields, not the properties, so the text is the same
        ' whatever the current status is.
        strSQL = "Update SvcHBill Set "
        ' With lOrderBillID at 5 and lOrderCargoNameID at -1, the text so far reads Update
        ' SvcHBill Set OrderBillID =5,OrderCargoNameID =-1,.
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "OrderCargoNameID =" & lOrderCargoNameID & ","
        strSQL = strSQL & "OrderCustomID =" & lOrderCustomID & ","
        strSQL = strSQL & "OrderProfitID =" & lOrderProfitID & ","
        strSQL = strSQL & "OrderCustomerID =" & lOrderCustomerID & ","
        strSQL = strSQL & "OrderQuantityID =" & lOrderQuantityID & ","
        strSQL = strSQL & "OrderSubQtyID =" & lOrderSubQtyID & ","
        strSQL = strSQL & "OrderAirID =" & lOrderAirID & ","
        strSQL = strSQL & "OrderShipperID =" & lOrderShipperID & ","
        strSQL = strSQL & "OrderPortID =" & lOrderPortID & ","
        strSQL = strSQL & "TruckBillID =" & lTruckBillID & ","
        strSQL = strSQL & "OrderDangerID =" & lOrderDangerID & ","
        strSQL = strSQL & "OrderStockID =" & lOrderStockID & ","
        strSQL = strSQL & "OrderDisVslvoyageID =" & lOrderDisVslvoyageID & ","
        strSQL = strSQL & "HBLType =" & lHBLType & ","
        ' The single quotes around each string value are added here, and SB_FormatSQLString is
        ' applied only to the value between them.
        strSQL = strSQL & "MasterCode ='" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
        strSQL = strSQL & "MBLCode ='" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "BLCode ='" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "ReferenceCode ='" & G_objService.SB_FormatSQLString(strReferenceCode) & "',"
        strSQL = strSQL & "HBarCode ='" & G_objService.SB_FormatSQLString(strHBarCode) & "',"
        strSQL = strSQL & "HBillPayType =" & lHBillPayType & ","
        strSQL = strSQL & "HTransModeType =" & lHTransModeType & ","
        strSQL = strSQL & "HMstPayModeType =" & lHMstPayModeType & ","
        strSQL = strSQL & "HSubPayModeType =" & lHSubPayModeType & ","
        ' HH is the 24-hour hour and the pattern stops at seconds. A time of 3:05:09.750 PM is
        ' written as 15:05:09, and the fraction is not saved.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "StatusHBillType =" & lStatusHBillType & ","
        strSQL = strSQL & "HBLNote ='" & G_objService.SB_FormatSQLString(strHBLNote) & "',"
        strSQL = strSQL & "HBillNote ='" & G_objService.SB_FormatSQLString(strHBillNote) & "',"
        strSQL = strSQL & "ClassNo ='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "HBLCloseFlag =" & lHBLCloseFlag & ","
        strSQL = strSQL & "HBLCloseDate ='" & Format(dtHBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "HBLClosePersonNo ='" & G_objService.SB_FormatSQLString(strHBLClosePersonNo) & "',"
        strSQL = strSQL & "HBLOverFlag =" & lHBLOverFlag & ","
        strSQL = strSQL & "HBLOverDate ='" & Format(dtHBLOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "HBLOverPersonNo ='" & G_objService.SB_FormatSQLString(strHBLOverPersonNo) & "',"
        strSQL = strSQL & "OrderBillIDsBitCount =" & lOrderBillIDsBitCount & ","
        strSQL = strSQL & "CommitFlag =" & lCommitFlag & ","
        strSQL = strSQL & "CommitDate ='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CommitPersonNo ='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & "GrantFlag =" & lGrantFlag & ","
        strSQL = strSQL & "GrantDate ='" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "GrantPersonNo ='" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"
        strSQL = strSQL & "OrderVslvoyageID =" & lOrderVslvoyageID & ","
        strSQL = strSQL & "HBLInnerType =" & lHBLInnerType & ","
        strSQL = strSQL & "BLManageNote ='" & G_objService.SB_FormatSQLString(strBLManageNote) & "',"
        strSQL = strSQL & "BLSalesNo ='" & G_objService.SB_FormatSQLString(strBLSalesNo) & "',"
        strSQL = strSQL & "HBLDestination ='" & G_objService.SB_FormatSQLString(strHBLDestination) & "',"
        strSQL = strSQL & "OrderHBLOpID =" & lOrderHBLOpID & ","
        strSQL = strSQL & "HBLDestNo ='" & G_objService.SB_FormatSQLString(strHBLDestNo) & "',"
        strSQL = strSQL & "HBLOriCount =" & lHBLOriCount & ","
        strSQL = strSQL & "HBLCopyCount =" & lHBLCopyCount & ","
        strSQL = strSQL & "HMstPayModeName ='" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"
        strSQL = strSQL & "HBLDistributeNo ='" & G_objService.SB_FormatSQLString(strHBLDistributeNo) & "',"
        strSQL = strSQL & "HBLDeliveryType =" & lHBLDeliveryType & ","
        strSQL = strSQL & "IssueDate ='" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "IssuePlaceNo ='" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "',"
        strSQL = strSQL & "IssuePlaceName ='" & G_objService.SB_FormatSQLString(strIssuePlaceName) & "',"
        strSQL = strSQL & "PayAtPlace ='" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"
        strSQL = strSQL & "OnBrdVslvoy ='" & G_objService.SB_FormatSQLString(strOnBrdVslvoy) & "',"
        strSQL = strSQL & "OnBrdLoading ='" & G_objService.SB_FormatSQLString(strOnBrdLoading) & "',"
        strSQL = strSQL & "OnBrdDate ='" & Format(dtOnBrdDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LEACount =" & lLEACount & ","
        strSQL = strSQL & "SEACount =" & lSEACount & ","
        ' Decimal values are concatenated without quotes, like the integers. A cleared value gives
        ' CertifyFlag =0,.
        strSQL = strSQL & "CertifyFlag =" & cCertifyFlag & ","
        strSQL = strSQL & "HOPType =" & lHOPType & ","
        strSQL = strSQL & "HOPResult =" & lHOPResult & ","
        strSQL = strSQL & "HDepNo ='" & G_objService.SB_FormatSQLString(strHDepNo) & "',"
        strSQL = strSQL & "HCommitDepNo ='" & G_objService.SB_FormatSQLString(strHCommitDepNo) & "',"
        strSQL = strSQL & "HBLConChar ='" & G_objService.SB_FormatSQLString(strHBLConChar) & "',"
        strSQL = strSQL & "TrcIssueDODate ='" & Format(dtTrcIssueDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcChangeDODate ='" & Format(dtTrcChangeDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcReleaseDate ='" & Format(dtTrcReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcHBadNote ='" & G_objService.SB_FormatSQLString(strTrcHBadNote) & "',"
        strSQL = strSQL & "TrcHEDIFlag =" & lTrcHEDIFlag & ","
        strSQL = strSQL & "WebHBLFlag =" & lWebHBLFlag & ","
        strSQL = strSQL & "WebHBLDate ='" & Format(dtWebHBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "WebHBLPersonNo ='" & G_objService.SB_FormatSQLString(strWebHBLPersonNo) & "',"
        strSQL = strSQL & "TrcCustomDate ='" & Format(dtTrcCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "HOut1ID =" & lHOut1ID & ","
        strSQL = strSQL & "HOut2ID =" & lHOut2ID & ","
        strSQL = strSQL & "HOut3ID =" & lHOut3ID & ","
        strSQL = strSQL & "OrderCusQtyID =" & lOrderCusQtyID & ","
        strSQL = strSQL & "EditTimeStamp =" & lEditTimeStamp & ","
        strSQL = strSQL & "OrderSeaID =" & lOrderSeaID & ","
        strSQL = strSQL & "UserDefined1 ='" & G_objService.SB_FormatSQLString(strUserDefined1) & "',"
        strSQL = strSQL & "UserDefined2 ='" & G_objService.SB_FormatSQLString(strUserDefined2) & "',"
        strSQL = strSQL & "UserDefined3 ='" & G_objService.SB_FormatSQLString(strUserDefined3) & "',"
        strSQL = strSQL & "UserDefined4 ='" & G_objService.SB_FormatSQLString(strUserDefined4) & "',"
        strSQL = strSQL & "UserDefined5 =" & cUserDefined5 & ","
        strSQL = strSQL & "UserDefined6 =" & cUserDefined6 & ","
        strSQL = strSQL & "UserDefined7 ='" & Format(dtUserDefined7, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UserDefined8 ='" & Format(dtUserDefined8, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SignPersonNo ='" & G_objService.SB_FormatSQLString(strSignPersonNo) & "',"
        strSQL = strSQL & "SignDate ='" & Format(dtSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "OpNo ='" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSQL = strSQL & "ImExType =" & lImExType & ","
        ' This is the last column, so it has no trailing comma before the Where clause.
        strSQL = strSQL & "AirSeaType =" & lAirSeaType & ""
        ' The key is read from the field at build time. With lHBillID at -1 the statement ends in
        ' Where HBillID =-1.
        strSQL = strSQL & " Where HBillID =" & lHBillID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the Values list are positional, so both must keep the same order and
    ''' count. A field added to the class also needs a line in each list here, and in GetUpdateSQL,
    ''' LoadDataFromDB and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' HBillID is not in this list, so the key comes from the database, and SaveToDB reads it
        ' back through DB_GetInsertID.
        strSQL = "Insert Into SvcHBill ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "OrderCargoNameID,"
        strSQL = strSQL & "OrderCustomID,"
        strSQL = strSQL & "OrderProfitID,"
        strSQL = strSQL & "OrderCustomerID,"
        strSQL = strSQL & "OrderQuantityID,"
        strSQL = strSQL & "OrderSubQtyID,"
        strSQL = strSQL & "OrderAirID,"
        strSQL = strSQL & "OrderShipperID,"
        strSQL = strSQL & "OrderPortID,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "OrderDangerID,"
        strSQL = strSQL & "OrderStockID,"
        strSQL = strSQL & "OrderDisVslvoyageID,"
        strSQL = strSQL & "HBLType,"
        strSQL = strSQL & "MasterCode,"
        strSQL = strSQL & "MBLCode,"
        strSQL = strSQL & "BLCode,"
        strSQL = strSQL & "ReferenceCode,"
        strSQL = strSQL & "HBarCode,"
        strSQL = strSQL & "HBillPayType,"
        strSQL = strSQL & "HTransModeType,"
        strSQL = strSQL & "HMstPayModeType,"
        strSQL = strSQL & "HSubPayModeType,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "StatusHBillType,"
        strSQL = strSQL & "HBLNote,"
        strSQL = strSQL & "HBillNote,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "HBLCloseFlag,"
        strSQL = strSQL & "HBLCloseDate,"
        strSQL = strSQL & "HBLClosePersonNo,"
        strSQL = strSQL & "HBLOverFlag,"
        strSQL = strSQL & "HBLOverDate,"
        strSQL = strSQL & "HBLOverPersonNo,"
        strSQL = strSQL & "OrderBillIDsBitCount,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "CommitPersonNo,"
        strSQL = strSQL & "GrantFlag,"
        strSQL = strSQL & "GrantDate,"
        strSQL = strSQL & "GrantPersonNo,"
        strSQL = strSQL & "OrderVslvoyageID,"
        strSQL = strSQL & "HBLInnerType,"
        strSQL = strSQL & "BLManageNote,"
        strSQL = strSQL & "BLSalesNo,"
        strSQL = strSQL & "HBLDestination,"
        strSQL = strSQL & "OrderHBLOpID,"
        strSQL = strSQL & "HBLDestNo,"
        strSQL = strSQL & "HBLOriCount,"
        strSQL = strSQL & "HBLCopyCount,"
        strSQL = strSQL & "HMstPayModeName,"
        strSQL = strSQL & "HBLDistributeNo,"
        strSQL = strSQL & "HBLDeliveryType,"
        strSQL = strSQL & "IssueDate,"
        strSQL = strSQL & "IssuePlaceNo,"
        strSQL = strSQL & "IssuePlaceName,"
        strSQL = strSQL & "PayAtPlace,"
        strSQL = strSQL & "OnBrdVslvoy,"
        strSQL = strSQL & "OnBrdLoading,"
        strSQL = strSQL & "OnBrdDate,"
        strSQL = strSQL & "LEACount,"
        strSQL = strSQL & "SEACount,"
        strSQL = strSQL & "CertifyFlag,"
        strSQL = strSQL & "HOPType,"
        strSQL = strSQL & "HOPResult,"
        strSQL = strSQL & "HDepNo,"
        strSQL = strSQL & "HCommitDepNo,"
        strSQL = strSQL & "HBLConChar,"
        strSQL = strSQL & "TrcIssueDODate,"
        strSQL = strSQL & "TrcChangeDODate,"
        strSQL = strSQL & "TrcReleaseDate,"
        strSQL = strSQL & "TrcHBadNote,"
        strSQL = strSQL & "TrcHEDIFlag,"
        strSQL = strSQL & "WebHBLFlag,"
        strSQL = strSQL & "WebHBLDate,"
        strSQL = strSQL & "WebHBLPersonNo,"
        strSQL = strSQL & "TrcCustomDate,"
        strSQL = strSQL & "HOut1ID,"
        strSQL = strSQL & "HOut2ID,"
        strSQL = strSQL & "HOut3ID,"
        strSQL = strSQL & "OrderCusQtyID,"
        strSQL = strSQL & "EditTimeStamp,"
        strSQL = strSQL & "OrderSeaID,"
        strSQL = strSQL & "UserDefined1,"
        strSQL = strSQL & "UserDefined2,"
        strSQL = strSQL & "UserDefined3,"
        strSQL = strSQL & "UserDefined4,"
        strSQL = strSQL & "UserDefined5,"
        strSQL = strSQL & "UserDefined6,"
        strSQL = strSQL & "UserDefined7,"
        strSQL = strSQL & "UserDefined8,"
        strSQL = strSQL & "SignPersonNo,"
        strSQL = strSQL & "SignDate,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "OpNo,"
        strSQL = strSQL & "ImExType,"
        ' This is the last column name, so it has no trailing comma.
        strSQL = strSQL & "AirSeaType"
        ' The Values list that follows repeats the column order above, slot for slot.
        strSQL = strSQL & ") Values("
        ' For a record fresh from ClearData the text continues Values(-1,-1,-1, and so on through
        ' the leading Integer slots.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lOrderCargoNameID & ","
        strSQL = strSQL & lOrderCustomID & ","
        strSQL = strSQL & lOrderProfitID & ","
        strSQL = strSQL & lOrderCustomerID & ","
        strSQL = strSQL & lOrderQuantityID & ","
        strSQL = strSQL & lOrderSubQtyID & ","
        strSQL = strSQL & lOrderAirID & ","
        strSQL = strSQL & lOrderShipperID & ","
        strSQL = strSQL & lOrderPortID & ","
        strSQL = strSQL & lTruckBillID & ","
        strSQL = strSQL & lOrderDangerID & ","
        strSQL = strSQL & lOrderStockID & ","
        strSQL = strSQL & lOrderDisVslvoyageID & ","
        strSQL = strSQL & lHBLType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReferenceCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBarCode) & "',"
        strSQL = strSQL & lHBillPayType & ","
        strSQL = strSQL & lHTransModeType & ","
        strSQL = strSQL & lHMstPayModeType & ","
        strSQL = strSQL & lHSubPayModeType & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & lStatusHBillType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBillNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & lHBLCloseFlag & ","
        strSQL = strSQL & "'" & Format(dtHBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLClosePersonNo) & "',"
        strSQL = strSQL & lHBLOverFlag & ","
        strSQL = strSQL & "'" & Format(dtHBLOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLOverPersonNo) & "',"
        strSQL = strSQL & lOrderBillIDsBitCount & ","
        strSQL = strSQL & lCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & lGrantFlag & ","
        strSQL = strSQL & "'" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"
        strSQL = strSQL & lOrderVslvoyageID & ","
        strSQL = strSQL & lHBLInnerType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLManageNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLDestination) & "',"
        strSQL = strSQL & lOrderHBLOpID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLDestNo) & "',"
        strSQL = strSQL & lHBLOriCount & ","
        strSQL = strSQL & lHBLCopyCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLDistributeNo) & "',"
        strSQL = strSQL & lHBLDeliveryType & ","
        strSQL = strSQL & "'" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIssuePlaceName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOnBrdVslvoy) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOnBrdLoading) & "',"
        strSQL = strSQL & "'" & Format(dtOnBrdDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lLEACount & ","
        strSQL = strSQL & lSEACount & ","
        strSQL = strSQL & cCertifyFlag & ","
        strSQL = strSQL & lHOPType & ","
        strSQL = strSQL & lHOPResult & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHDepNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHCommitDepNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLConChar) & "',"
        strSQL = strSQL & "'" & Format(dtTrcIssueDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTrcChangeDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTrcReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrcHBadNote) & "',"
        strSQL = strSQL & lTrcHEDIFlag & ","
        strSQL = strSQL & lWebHBLFlag & ","
        strSQL = strSQL & "'" & Format(dtWebHBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWebHBLPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtTrcCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lHOut1ID & ","
        strSQL = strSQL & lHOut2ID & ","
        strSQL = strSQL & lHOut3ID & ","
        strSQL = strSQL & lOrderCusQtyID & ","
        strSQL = strSQL & lEditTimeStamp & ","
        strSQL = strSQL & lOrderSeaID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined4) & "',"
        strSQL = strSQL & cUserDefined5 & ","
        strSQL = strSQL & cUserDefined6 & ","
        strSQL = strSQL & "'" & Format(dtUserDefined7, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtUserDefined8, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSignPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSQL = strSQL & lImExType & ","
        ' This is the last value, so it has no trailing comma and must pair with AirSeaType in the
        ' column list.
        strSQL = strSQL & lAirSeaType & ""
        ' No clause after the Values list returns the new key; obtaining it is left to
        ' DB_GetInsertID.
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to a blank new record. Integers become -1, strings empty, dates
    ''' 1900-01-01, decimals 0, HBillID -1 and the status nObjIsNew. Fields are written directly,
    ''' bypassing the setters. Saving a cleared object as it is writes these values, for example -1
    ''' into every integer column and '1900-01-01 00:00:00' into every date column.
    ''' </summary>
    Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status is set first, and because no setter is called below, nothing moves it
        ' afterwards.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.nObjIsNew

        ' -1 marks "no row yet". LoadFromDB, CopyFromDB and Delete treat a negative ID as nothing
        ' to work on.
        lHBillID = -1
        ' The Integer fields use -1, the same marker as HBillID. A setter called with -1 on a
        ' cleared object therefore changes nothing.
        lOrderBillID = -1
        lOrderCargoNameID = -1
        lOrderCustomID = -1
        lOrderProfitID = -1
        lOrderCustomerID = -1
        lOrderQuantityID = -1
        lOrderSubQtyID = -1
        lOrderAirID = -1
        lOrderShipperID = -1
        lOrderPortID = -1
        lTruckBillID = -1
        lOrderDangerID = -1
        lOrderStockID = -1
        lOrderDisVslvoyageID = -1
        lHBLType = -1
        ' String fields get an empty string rather than Nothing, so their getters on a cleared
        ' object do not return Nothing.
        strMasterCode = ""
        strMBLCode = ""
        strBLCode = ""
        strReferenceCode = ""
        strHBarCode = ""
        lHBillPayType = -1
        lHTransModeType = -1
        lHMstPayModeType = -1
        lHSubPayModeType = -1
        ' Assigning CDate("1900-01-01") through a date setter on a cleared object compares equal
        ' under Date.Compare and leaves the value and status alone.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        lStatusHBillType = -1
        strHBLNote = ""
        strHBillNote = ""
        strClassNo = ""
        lHBLCloseFlag = -1
        dtHBLCloseDate = CDate("1900-01-01")
        strHBLClosePersonNo = ""
        lHBLOverFlag = -1
        dtHBLOverDate = CDate("1900-01-01")
        strHBLOverPersonNo = ""
        lOrderBillIDsBitCount = -1
        lCommitFlag = -1
        dtCommitDate = CDate("1900-01-01")
        strCommitPersonNo = ""
        lGrantFlag = -1
        dtGrantDate = CDate("1900-01-01")
        strGrantPersonNo = ""
        lOrderVslvoyageID = -1
        lHBLInnerType = -1
        strBLManageNote = ""
        strBLSalesNo = ""
        strHBLDestination = ""
        lOrderHBLOpID = -1
        strHBLDestNo = ""
        lHBLOriCount = -1
        lHBLCopyCount = -1
        strHMstPayModeName = ""
        strHBLDistributeNo = ""
        lHBLDeliveryType = -1
        dtIssueDate = CDate("1900-01-01")
        strIssuePlaceNo = ""
        strIssuePlaceName = ""
        strPayAtPlace = ""
        strOnBrdVslvoy = ""
        strOnBrdLoading = ""
        dtOnBrdDate = CDate("1900-01-01")
        lLEACount = -1
        lSEACount = -1
        ' Decimal fields reset to 0, not -1.
        cCertifyFlag = 0
        lHOPType = -1
        lHOPResult = -1
        strHDepNo = ""
        strHCommitDepNo = ""
        strHBLConChar = ""
        dtTrcIssueDODate = CDate("1900-01-01")
        dtTrcChangeDODate = CDate("1900-01-01")
        dtTrcReleaseDate = CDate("1900-01-01")
        strTrcHBadNote = ""
        lTrcHEDIFlag = -1
        lWebHBLFlag = -1
        dtWebHBLDate = CDate("1900-01-01")
        strWebHBLPersonNo = ""
        dtTrcCustomDate = CDate("1900-01-01")
        lHOut1ID = -1
        lHOut2ID = -1
        lHOut3ID = -1
        lOrderCusQtyID = -1
        lEditTimeStamp = -1
        lOrderSeaID = -1
        strUserDefined1 = ""
        strUserDefined2 = ""
        strUserDefined3 = ""
        strUserDefined4 = ""
        cUserDefined5 = 0
        cUserDefined6 = 0
        dtUserDefined7 = CDate("1900-01-01")
        dtUserDefined8 = CDate("1900-01-01")
        strSignPersonNo = ""
        dtSignDate = CDate("1900-01-01")
        strDepartmentNo = ""
        strSectionNo = ""
        strOpNo = ""
        lImExType = -1
        lAirSeaType = -1
    End Sub

    ''' <summary>
    ''' Called from the constructor, so every new instance starts as a blank nObjIsNew record.
    ''' </summary>
    Private Sub SetDefaultNew()

        ClearData()
        
    End Sub

	''' <summary>
	''' Only nObjIsLoad moves, and it moves to nObjIsAlter, so a record read from the database is
	''' updated on the next SaveToDB. A new record stays nObjIsNew so it is still inserted. A
	''' deleted one is not revived by later edits. Any other status is left as it is.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.nObjIsNew
				Exit Sub
			Case CalvoBex.SysConst.SysObjStatusConstants.nObjIsAlter
				Exit Sub
			Case CalvoBex.SysConst.SysObjStatusConstants.nObjIsLoad
				' Example: after LoadFromDB the status is nObjIsLoad. The first real setter change
				' lands here and sets nObjIsAlter, and every later change exits through the
				' nObjIsAlter case until SaveToDB or LoadFromDB sets nObjIsLoad again.
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.nObjIsAlter
			Case CalvoBex.SysConst.SysObjStatusConstants.nObjIsDeleted
				Exit Sub
		End Select
	End Sub
End Class
