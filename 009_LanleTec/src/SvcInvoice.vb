' Maps one SvcInvoice row onto an object that has one private field and one property per column,
' plus a status recording whether the object still matches the database. LoadFromDB and Delete
' read a row through LoadDataFromDB, which copies columns straight into the fields. SaveToDB uses
' the status to choose between GetInsertSQL and GetUpdateSQL, then sends that text through
' G_objService. ClearData resets everything to NewState with InvoiceID -1. The setters move a
' loaded, unchanged object to DirtyState through ChangeObjStatus, while loads, clears and saves
' assign fields and status directly. SetService stores the service that every load, save and
' delete uses.
Imports ADODB
Imports CalvoBex.SysConst
''' <summary>
''' Data object for one row of the SvcInvoice table. The status field decides what SaveToDB sends.
''' NewState means an insert, DirtyState an update keyed by InvoiceID, and GhostState nothing,
''' because the object matches the row it was loaded from or saved to.
''' </summary>
Public Class SvcInvoice
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' A fresh object starts cleared: NewState and InvoiceID -1, so its first SaveToDB is an
    ''' insert.
    ''' </summary>
    Public Sub New()
        ' ClearData runs through SetDefaultNew, so every field holds its cleared value and the
        ' link IDs hold -1 before any property is read.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection. On False the previous
    ''' G_objService is left as it was, and every load, save and delete below goes through that
    ''' field.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The argument is checked before it is stored, so a disconnected service never replaces
        ' the one already held. A Nothing argument raises an error here, because this function has
        ' no error handler.
        If objSvc.DB_IsConnect() Then
            ' Only the reference is stored. LoadFromDB, SaveToDB and Delete test DB_IsConnect
            ' again on each call instead of relying on this check.
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '内存实例对象状态
    Private lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' Starts as Nothing. The failure paths join text with +, and VB string concatenation treats
    ''' Nothing as an empty string, so the first appended message needs no earlier reset.
    ''' </summary>
    Private strErrorMsg As String   '错误消息

    ''' <summary>
    ''' The setter assigns the state directly and does not go through ChangeObjStatus. A caller can
    ''' force DirtyState to get an update, or GhostState to make SaveToDB skip the write.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' The comparison only skips storing an equal value. Assigning the same value would
            ' have no other effect, because this setter touches nothing else.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Failure paths append ErrorToString() to this text. Nothing here clears it on success, so it
    ''' can still hold text from an earlier failed call.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '实例成员变量属性
    Private lInvoiceID As Integer
    ''' <summary>
    ''' Each field maps to the table column whose name is the field name without its type prefix (l,
    ''' str, c or dt). LoadDataFromDB, ClearData and both SQL builders use the fields directly,
    ''' never the properties.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lOrderQuantityID As Integer
    Private lOrderPortID As Integer
    Private lOrderSeaID As Integer
    Private lOrderVslvoyageID As Integer
    Private strAccountCode As String
    Private strInvoiceCode As String
    Private strCallCode As String
    Private strCheckCode As String
    Private strSubAccountCode As String
    Private strAccountObjectNo As String
    Private strTitleObjectNo As String
    Private strObjectName As String
    ''' <summary>
    ''' Decimal fields (prefix c) are read with SB_MyVal, cleared to 0 by assigning Nothing, and
    ''' written without quotes.
    ''' </summary>
    Private cTotalFeeAmount As Decimal
    Private lAccountType As Integer
    Private lCurrencyType As Integer
    Private lCreditDebitType As Integer
    Private lAccBillPayType As Integer
    Private lAccountPayType As Integer
    Private lStatusInvoiceType As Integer
    Private strInvoiceNote As String
    ''' <summary>
    ''' Date fields (prefix dt) are read with DB_MyDate and written quoted in the fixed pattern
    ''' yyyy-MM-dd HH:mm:ss by both SQL builders.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    ''' <summary>
    ''' Integer flag and type fields such as this one clear to 0, are read with SB_MyVal and are
    ''' written without quotes.
    ''' </summary>
    Private lPrintFlag As Integer
    Private dtPrintDate As Date
    Private strPrintPersonNo As String
    Private strClassNo As String
    Private strDepartmentNo As String
    Private strInvoHBLCode As String
    Private lCheckFlag As Integer
    Private dtCheckDate As Date
    Private strCheckPersonNo As String
    Private lReceiveFlag As Integer
    Private dtReceiveDate As Date
    Private strReceivePersonNo As String
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private cOverFeeAmount As Decimal
    Private lInvoiceType As Integer
    Private strCancelNote As String
    Private lTransFlag As Integer
    Private dtTransDate As Date
    Private strCustomerCode As String
    Private strSalesNo As String
    Private cUSDExchangeRate As Decimal
    Private strDRCode As String
    Private strBLCode As String
    Private strVessleName As String
    Private strVoyage As String
    Private dtShippingDate As Date
    Private strConNote As String
    Private strCargoNameC As String
    Private strLoadingPortName As String
    Private strDeliveryPortName As String
    Private cQtyCount As Decimal
    Private cWTCount As Decimal
    Private cVolCount As Decimal
    Private strPackage As String
    Private strPrintFeeName As String
    Private cTotalTaxAmount As Decimal
    Private cTaxRate As Decimal
    Private strSectionNo As String
    Private strVATNote As String
    Private lItemAccType As Integer
    Private strLTPersonNo As String
    Private dtLTDate As Date
    ''' <summary>
    ''' Declared as DateTime, while most date fields use Date. In VB both names are the same type,
    ''' so reading, comparing and formatting behave alike.
    ''' </summary>
    Private dtInvoiceDate As DateTime
    Private strInvoSales As String
    Private dtVoyageDate As DateTime
    Private strJOBNO As String
    Private strInvoiceName As String
    Private cUnitPrice As Decimal
    Private lUnitNum As Integer
    Private cTaxAmount As Decimal
    Private strOverObject As String
    Private lApplyFlag As Integer
    Private dtApplyDate As Date
    Private strApplyPersonNo As String
    Private lDeleteFlag As Integer
    Private dtDeleteDate As Date
    Private strDeletePersonNo As String
    Private strTransPersonNo As String
    Private strPDFURL As String
    ''' <summary>
    ''' Unlike the other plain Integer fields, this one clears to -1 rather than 0.
    ''' </summary>
    Private lOldInvoID As Integer
    Private lSendType As Integer
    Private lInnerType As Integer
    Private strTaxCode As String
    Private strTaxAddress As String
    Private strRMBBankCode As String
    Private strRMBBankName As String
    Private lBankType As Integer
    Private lBRIVEVIOType As Integer
    Private lRefFlag As Integer
    Private strRefNote As String
    Private strChkNoteFlowCode As String
    Private lInvoModeFlag As Integer
    Private lFirstSHFlag As Integer
    Private strFirstSHPersonNo As String
    Private dtFirstSHTime As Date
    Private lSecondSHFlag As Integer
    Private strSecondSHPersonNo As String
    Private dtSecondSHTime As Date
    Private strKPDepartmentNo As String
    Private lISFMSFlag As Integer
    Private lISTMSFlag As Integer
    Private lISWMSFlag As Integer
    Private lISCMSFlag As Integer
    Private lISFTMSFlag As Integer
    Private lISOtherFlag1 As Integer
    Private lISOtherFlag2 As Integer
    Private lInvoiceSpecies As Integer
    Private lInteriorInvoiceType As Integer
    Private dtRedDate As Date
    Private lCumulativesum As Integer
    Private strRedPersonNo As String
    Private lRedFlag As Integer
    ''' <summary>
    ''' A String field even though its name ends in ID. It is read with SB_MyTrim and written
    ''' quoted, not as a number.
    ''' </summary>
    Private strReallnvID As String
    Private strReallnvCode As String
    Private strInvoiceIssuedPsnName As String
    Private strInvoiceCheckedPsnName As String
    Private strInvoiceCashPsnName As String
    Private strServicePdfUrl As String
    Private strOldAccountCode As String
    Private strOldAccountCodeName As String
    Private strServiceRedCode As String
    Private strServiceAmount As String
    Private strAccountCodeName As String
    Private lServiceTransFlag As Integer
    Private strSaveJosn As String
    Private strUSDTaxCode As String
    Private strUSDEMail3 As String
    Private strUSDBankCode As String
    Private strUSDBankName As String

    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus. Changing the key does not
    ''' make a loaded object dirty, yet the next update is sent to the row with the new key.
    ''' </summary>
    Public Property InvoiceID() As Integer
        Get
            ' GetUpdateSQL reads this for its WHERE clause. LoadFromDB, CopyFromDB and Delete use
            ' it as the key when they get no argument or a negative one.
            Return lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            ' Example: a fresh object given InvoiceID 42 and then sent LoadFromDB() loads row 42.
            ' Setting a negative key makes LoadFromDB() and Delete() with no argument return
            ' False.
            lInvoiceID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every setter below follows one rule. An equal value changes nothing. A different value turns
    ''' GhostState into DirtyState, while NewState, DirtyState and BranchState stay as they are.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' ClearData gives this field -1, and both SQL builders write it without quotes. Saving
            ' a cleared object therefore sends OrderBillID =-1 in an update, and -1 as the first
            ' value of an insert.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: a row loaded with HBillID 9 and then given 10 moves from GhostState to DirtyState.
    ''' The next SaveToDB sends HBillID =10 along with every other column, then returns the object
    ''' to GhostState.
    ''' </summary>
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' On a NewState object a change only alters what the insert will carry, because
    ''' ChangeObjStatus leaves NewState as it is.
    ''' </summary>
    Public Property OrderQuantityID() As Integer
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

    ''' <summary>
    ''' Setting this back to its loaded value does not undo DirtyState. ChangeObjStatus has no path
    ''' back to GhostState; only a successful load, a successful save or the ObjStatus setter puts
    ''' it there.
    ''' </summary>
    Public Property OrderPortID() As Integer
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

    ''' <summary>
    ''' Comparison is plain Integer equality, so 0 differs from the cleared -1. Setting 0 on a
    ''' loaded object whose value is -1 marks it dirty.
    ''' </summary>
    Public Property OrderSeaID() As Integer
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

    ''' <summary>
    ''' Last of the six link IDs that ClearData sets to -1. The other Integer fields clear to 0,
    ''' except InvoiceID and OldInvoID.
    ''' </summary>
    Public Property OrderVslvoyageID() As Integer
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

    ''' <summary>
    ''' Loaded through SB_MyTrim and written between single quotes after SB_FormatSQLString, the
    ''' same handling every String column in this class gets.
    ''' </summary>
    Public Property AccountCode() As String
        Get
            Return strAccountCode
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
            ' empty field does not mark the object dirty.
            If strAccountCode <> Value Then
                strAccountCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared to an empty string, so an insert from a cleared object writes a quoted value for
    ''' this column. Neither SQL builder writes NULL for any column.
    ''' </summary>
    Public Property InvoiceCode() As String
        Get
            Return strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' LoadDataFromDB and ClearData write strCallCode directly, so only this setter can mark a
    ''' loaded object dirty because of this column.
    ''' </summary>
    Public Property CallCode() As String
        Get
            Return strCallCode
        End Get
        Set(ByVal Value As String)
            If strCallCode <> Value Then
                strCallCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the value exactly as given. Only the load path passes the column through
    ''' SB_MyTrim.
    ''' </summary>
    Public Property CheckCode() As String
        Get
            Return strCheckCode
        End Get
        Set(ByVal Value As String)
            If strCheckCode <> Value Then
                strCheckCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' In the update this becomes the item SubAccountCode =, then the quoted result of
    ''' SB_FormatSQLString, then the comma that every item except the last one carries.
    ''' </summary>
    Public Property SubAccountCode() As String
        Get
            Return strSubAccountCode
        End Get
        Set(ByVal Value As String)
            If strSubAccountCode <> Value Then
                strSubAccountCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: when a loaded object gets a different AccountObjectNo it turns DirtyState, and the
    ''' next SaveToDB carries the new value in the quoted AccountObjectNo item.
    ''' </summary>
    Public Property AccountObjectNo() As String
        Get
            Return strAccountObjectNo
        End Get
        Set(ByVal Value As String)
            If strAccountObjectNo <> Value Then
                strAccountObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the other String columns, this is cleared to an empty string by ClearData, not to
    ''' Nothing.
    ''' </summary>
    Public Property TitleObjectNo() As String
        Get
            Return strTitleObjectNo
        End Get
        Set(ByVal Value As String)
            If strTitleObjectNo <> Value Then
                strTitleObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text set here reaches the SQL only after SB_FormatSQLString, in the update and in the insert
    ''' alike.
    ''' </summary>
    Public Property ObjectName() As String
        Get
            Return strObjectName
        End Get
        Set(ByVal Value As String)
            If strObjectName <> Value Then
                strObjectName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read with SB_MyVal, the same helper the Integer columns use, and written without quotes in
    ''' both SQL builders.
    ''' </summary>
    Public Property TotalFeeAmount() As Decimal
        Get
            Return cTotalFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is numeric, so 1.0 and 1.00 are equal and do not mark the object
            ' dirty.
            If cTotalFeeAmount <> Value Then
                cTotalFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer type codes such as this one clear to 0, so a fresh object inserts 0 here when the
    ''' setter is never called.
    ''' </summary>
    Public Property AccountType() As Integer
        Get
            Return lAccountType
        End Get
        Set(ByVal Value As Integer)
            If lAccountType <> Value Then
                lAccountType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as a bare Integer. This class attaches no meaning to its values and checks no range
    ''' before writing it.
    ''' </summary>
    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted, including negative ones, and is written to the SQL as it stands.
    ''' </summary>
    Public Property CreditDebitType() As Integer
        Get
            Return lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccBillPayType() As Integer
        Get
            Return lAccBillPayType
        End Get
        Set(ByVal Value As Integer)
            If lAccBillPayType <> Value Then
                lAccBillPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: a fresh object given 2 here stays in NewState, and the insert's value list carries
    ''' 2 in this column's position.
    ''' </summary>
    Public Property AccountPayType() As Integer
        Get
            Return lAccountPayType
        End Get
        Set(ByVal Value As Integer)
            If lAccountPayType <> Value Then
                lAccountPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared to 0, read with SB_MyVal and written without quotes, like the other type codes.
    ''' </summary>
    Public Property StatusInvoiceType() As Integer
        Get
            Return lStatusInvoiceType
        End Get
        Set(ByVal Value As Integer)
            If lStatusInvoiceType <> Value Then
                lStatusInvoiceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Free text, written inside quotes after SB_FormatSQLString, the same handling as the codes
    ''' above.
    ''' </summary>
    Public Property InvoiceNote() As String
        Get
            Return strInvoiceNote
        End Get
        Set(ByVal Value As String)
            If strInvoiceNote <> Value Then
                strInvoiceNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Compared as a full date and time, so a value that differs only by a second or less still
    ''' counts as a change.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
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
    ''' Nothing here fills this in when a save happens. SaveToDB writes whatever value the field
    ''' holds at that moment.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Saved exactly as last set or loaded. No save path puts the current user or time into it.
    ''' </summary>
    Public Property LatestPersonNo() As String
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
    ''' Example: a loaded row with PrintFlag 0 that is set to 1 becomes DirtyState, and the update
    ''' carries PrintFlag =1. PrintDate and PrintPersonNo keep their values unless they are set
    ''' separately.
    ''' </summary>
    Public Property PrintFlag() As Integer
        Get
            Return lPrintFlag
        End Get
        Set(ByVal Value As Integer)
            If lPrintFlag <> Value Then
                lPrintFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A date that is never set keeps the ClearData default. That default is written as an ordinary
    ''' quoted date, not as NULL.
    ''' </summary>
    Public Property PrintDate() As Date
        Get
            Return dtPrintDate
        End Get
        Set(ByVal Value As Date)
            If dtPrintDate <> Value Then
                dtPrintDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrintPersonNo() As String
        Get
            Return strPrintPersonNo
        End Get
        Set(ByVal Value As String)
            If strPrintPersonNo <> Value Then
                strPrintPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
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

    Public Property DepartmentNo() As String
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

    ''' <summary>
    ''' The field name matches the column InvoHBLCode in the read, the update and the insert.
    ''' Renaming one of these means changing all three.
    ''' </summary>
    Public Property InvoHBLCode() As String
        Get
            Return strInvoHBLCode
        End Get
        Set(ByVal Value As String)
            If strInvoHBLCode <> Value Then
                strInvoHBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flags clear to 0 and are written without quotes, so a flag that is never set is saved as 0.
    ''' </summary>
    Public Property CheckFlag() As Integer
        Get
            Return lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both SQL builders format this as yyyy-MM-dd HH:mm:ss, so any fraction of a second set here
    ''' is not saved. A reload can then return the time truncated to whole seconds.
    ''' </summary>
    Public Property CheckDate() As Date
        Get
            Return dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckPersonNo() As String
        Get
            Return strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting the flag does not touch ReceiveDate or ReceivePersonNo. Each column changes only
    ''' through its own setter.
    ''' </summary>
    Public Property ReceiveFlag() As Integer
        Get
            Return lReceiveFlag
        End Get
        Set(ByVal Value As Integer)
            If lReceiveFlag <> Value Then
                lReceiveFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReceiveDate() As Date
        Get
            Return dtReceiveDate
        End Get
        Set(ByVal Value As Date)
            If dtReceiveDate <> Value Then
                dtReceiveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReceivePersonNo() As String
        Get
            Return strReceivePersonNo
        End Get
        Set(ByVal Value As String)
            If strReceivePersonNo <> Value Then
                strReceivePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared to 0 and saved as a bare number. OverDate, OverPersonNo and OverFeeAmount are
    ''' separate columns that this setter leaves alone.
    ''' </summary>
    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData assigns Nothing, which is 0 for a Decimal, so a cleared object saves OverFeeAmount
    ''' as 0.
    ''' </summary>
    Public Property OverFeeAmount() As Decimal
        Get
            Return cOverFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cOverFeeAmount <> Value Then
                cOverFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceType() As Integer
        Get
            Return lInvoiceType
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceType <> Value Then
                lInvoiceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CancelNote() As String
        Get
            Return strCancelNote
        End Get
        Set(ByVal Value As String)
            If strCancelNote <> Value Then
                strCancelNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared to 0 and read with SB_MyVal. TransDate and TransPersonNo are set separately.
    ''' </summary>
    Public Property TransFlag() As Integer
        Get
            Return lTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lTransFlag <> Value Then
                lTransFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransDate() As Date
        Get
            Return dtTransDate
        End Get
        Set(ByVal Value As Date)
            If dtTransDate <> Value Then
                dtTransDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerCode() As String
        Get
            Return strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesNo() As String
        Get
            Return strSalesNo
        End Get
        Set(ByVal Value As String)
            If strSalesNo <> Value Then
                strSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written without quotes using the Decimal's string form. Nothing in this class applies it to
    ''' the other amounts.
    ''' </summary>
    Public Property USDExchangeRate() As Decimal
        Get
            Return cUSDExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If cUSDExchangeRate <> Value Then
                cUSDExchangeRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DRCode() As String
        Get
            Return strDRCode
        End Get
        Set(ByVal Value As String)
            If strDRCode <> Value Then
                strDRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLCode() As String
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

    Public Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal Value As String)
            If strVessleName <> Value Then
                strVessleName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read with DB_MyDate and written in the quoted yyyy-MM-dd HH:mm:ss pattern, like every other
    ''' date column here.
    ''' </summary>
    Public Property ShippingDate() As Date
        Get
            Return dtShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtShippingDate <> Value Then
                dtShippingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConNote() As String
        Get
            Return strConNote
        End Get
        Set(ByVal Value As String)
            If strConNote <> Value Then
                strConNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoNameC() As String
        Get
            Return strCargoNameC
        End Get
        Set(ByVal Value As String)
            If strCargoNameC <> Value Then
                strCargoNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingPortName() As String
        Get
            Return strLoadingPortName
        End Get
        Set(ByVal Value As String)
            If strLoadingPortName <> Value Then
                strLoadingPortName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortName() As String
        Get
            Return strDeliveryPortName
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortName <> Value Then
                strDeliveryPortName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' QtyCount, WTCount and VolCount are Decimal fields even though their names suggest counts, so
    ''' fractional values are kept and written as they are.
    ''' </summary>
    Public Property QtyCount() As Decimal
        Get
            Return cQtyCount
        End Get
        Set(ByVal Value As Decimal)
            If cQtyCount <> Value Then
                cQtyCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WTCount() As Decimal
        Get
            Return cWTCount
        End Get
        Set(ByVal Value As Decimal)
            If cWTCount <> Value Then
                cWTCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VolCount() As Decimal
        Get
            Return cVolCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolCount <> Value Then
                cVolCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Package() As String
        Get
            Return strPackage
        End Get
        Set(ByVal Value As String)
            If strPackage <> Value Then
                strPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrintFeeName() As String
        Get
            Return strPrintFeeName
        End Get
        Set(ByVal Value As String)
            If strPrintFeeName <> Value Then
                strPrintFeeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as set. Nothing here adds up TaxAmount or derives this total from TaxRate.
    ''' </summary>
    Public Property TotalTaxAmount() As Decimal
        Get
            Return cTotalTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTotalTaxAmount <> Value Then
                cTotalTaxAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' No amount in this class is computed from the rate; every column is saved exactly as it was
    ''' set.
    ''' </summary>
    Public Property TaxRate() As Decimal
        Get
            Return cTaxRate
        End Get
        Set(ByVal Value As Decimal)
            If cTaxRate <> Value Then
                cTaxRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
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

    Public Property VATNote() As String
        Get
            Return strVATNote
        End Get
        Set(ByVal Value As String)
            If strVATNote <> Value Then
                strVATNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared to 0, read with SB_MyVal and written without quotes.
    ''' </summary>
    Public Property ItemAccType() As Integer
        Get
            Return lItemAccType
        End Get
        Set(ByVal Value As Integer)
            If lItemAccType <> Value Then
                lItemAccType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LTPersonNo() As String
        Get
            Return strLTPersonNo
        End Get
        Set(ByVal Value As String)
            If strLTPersonNo <> Value Then
                strLTPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LTDate() As Date
        Get
            Return dtLTDate
        End Get
        Set(ByVal Value As Date)
            If dtLTDate <> Value Then
                dtLTDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared with DateTime, which is the same type as Date, so it follows the same load, compare
    ''' and format rules as the other dates.
    ''' </summary>
    Public Property InvoiceDate() As DateTime
        Get
            ' Assigning to the property name sets the getter's return value, so this returns
            ' dtInvoiceDate just as a Return statement would.
            InvoiceDate = dtInvoiceDate
        End Get
        Set(ByVal Value As DateTime)
            If dtInvoiceDate <> Value Then
                dtInvoiceDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoSales() As String
        Get
            Return strInvoSales
        End Get
        Set(ByVal Value As String)
            If strInvoSales <> Value Then
                strInvoSales = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoyageDate() As DateTime
        Get
            ' Same as InvoiceDate: assigning to the property name returns dtVoyageDate unchanged.
            VoyageDate = dtVoyageDate
        End Get
        Set(ByVal Value As DateTime)
            If dtVoyageDate <> Value Then
                dtVoyageDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property JOBNO() As String
        Get
            Return strJOBNO
        End Get
        Set(ByVal Value As String)
            If strJOBNO <> Value Then
                strJOBNO = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceName() As String
        Get
            Return strInvoiceName
        End Get
        Set(ByVal Value As String)
            If strInvoiceName <> Value Then
                strInvoiceName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' No product of UnitPrice and UnitNum is computed here. Each of these columns and TaxAmount is
    ''' saved as set.
    ''' </summary>
    Public Property UnitPrice() As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' An Integer, unlike the Decimal UnitPrice next to it, so fractional quantities cannot be
    ''' stored in this column.
    ''' </summary>
    Public Property UnitNum() As Integer
        Get
            Return lUnitNum
        End Get
        Set(ByVal Value As Integer)
            If lUnitNum <> Value Then
                lUnitNum = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxAmount() As Decimal
        Get
            Return cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTaxAmount <> Value Then
                cTaxAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverObject() As String
        Get
            Return strOverObject
        End Get
        Set(ByVal Value As String)
            If strOverObject <> Value Then
                strOverObject = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ApplyFlag() As Integer
        Get
            Return lApplyFlag
        End Get
        Set(ByVal Value As Integer)
            If lApplyFlag <> Value Then
                lApplyFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ApplyDate() As Date
        Get
            Return dtApplyDate
        End Get
        Set(ByVal Value As Date)
            If dtApplyDate <> Value Then
                dtApplyDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ApplyPersonNo() As String
        Get
            Return strApplyPersonNo
        End Get
        Set(ByVal Value As String)
            If strApplyPersonNo <> Value Then
                strApplyPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only a column value. Delete removes the row with a DELETE statement and never sets this
    ''' field, though it reloads it through LoadDataFromDB first.
    ''' </summary>
    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteDate() As Date
        Get
            Return dtDeleteDate
        End Get
        Set(ByVal Value As Date)
            If dtDeleteDate <> Value Then
                dtDeleteDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeletePersonNo() As String
        Get
            Return strDeletePersonNo
        End Get
        Set(ByVal Value As String)
            If strDeletePersonNo <> Value Then
                strDeletePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransPersonNo() As String
        Get
            Return strTransPersonNo
        End Get
        Set(ByVal Value As String)
            If strTransPersonNo <> Value Then
                strTransPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written quoted after SB_FormatSQLString, like any other text. No format check is made on the
    ''' value.
    ''' </summary>
    Public Property PDFURL() As String
        Get
            Return strPDFURL
        End Get
        Set(ByVal Value As String)
            If strPDFURL <> Value Then
                strPDFURL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets -1 here rather than 0. A loaded value replaces that default through SB_MyVal.
    ''' </summary>
    Public Property OldInvoID() As Integer
        Get
            Return lOldInvoID
        End Get
        Set(ByVal Value As Integer)
            If lOldInvoID <> Value Then
                lOldInvoID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared to 0, read with SB_MyVal and written without quotes, as are InnerType, BankType and
    ''' the other type codes below.
    ''' </summary>
    Public Property SendType() As Integer
        Get
            Return lSendType
        End Get
        Set(ByVal Value As Integer)
            If lSendType <> Value Then
                lSendType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InnerType() As Integer
        Get
            Return lInnerType
        End Get
        Set(ByVal Value As Integer)
            If lInnerType <> Value Then
                lInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quoted text in both SQL builders. The setter stores the value as given, without validation.
    ''' </summary>
    Public Property TaxCode() As String
        Get
            Return strTaxCode
        End Get
        Set(ByVal Value As String)
            If strTaxCode <> Value Then
                strTaxCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxAddress() As String
        Get
            Return strTaxAddress
        End Get
        Set(ByVal Value As String)
            If strTaxAddress <> Value Then
                strTaxAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RMBBankCode() As String
        Get
            Return strRMBBankCode
        End Get
        Set(ByVal Value As String)
            If strRMBBankCode <> Value Then
                strRMBBankCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RMBBankName() As String
        Get
            Return strRMBBankName
        End Get
        Set(ByVal Value As String)
            If strRMBBankName <> Value Then
                strRMBBankName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared to 0. A fresh object inserts 0 unless this is set before the first SaveToDB.
    ''' </summary>
    Public Property BankType() As Integer
        Get
            Return lBankType
        End Get
        Set(ByVal Value As Integer)
            If lBankType <> Value Then
                lBankType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BRIVEVIOType() As Integer
        Get
            Return lBRIVEVIOType
        End Get
        Set(ByVal Value As Integer)
            If lBRIVEVIOType <> Value Then
                lBRIVEVIOType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RefFlag() As Integer
        Get
            Return lRefFlag
        End Get
        Set(ByVal Value As Integer)
            If lRefFlag <> Value Then
                lRefFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RefNote() As String
        Get
            Return strRefNote
        End Get
        Set(ByVal Value As String)
            If strRefNote <> Value Then
                strRefNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ChkNoteFlowCode() As String
        Get
            Return strChkNoteFlowCode
        End Get
        Set(ByVal Value As String)
            If strChkNoteFlowCode <> Value Then
                strChkNoteFlowCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared to 0 and written as a bare number. Nothing in this class reads it to change how the
    ''' row is saved.
    ''' </summary>
    Public Property InvoModeFlag() As Integer
        Get
            Return lInvoModeFlag
        End Get
        Set(ByVal Value As Integer)
            If lInvoModeFlag <> Value Then
                lInvoModeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The flag, person and time for each of the two SH steps are three independent columns.
    ''' Setting the flag does not fill in the person or the time.
    ''' </summary>
    Public Property FirstSHFlag() As Integer
        Get
            Return lFirstSHFlag
        End Get
        Set(ByVal Value As Integer)
            If lFirstSHFlag <> Value Then
                lFirstSHFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FirstSHPersonNo() As String
        Get
            Return strFirstSHPersonNo
        End Get
        Set(ByVal Value As String)
            If strFirstSHPersonNo <> Value Then
                strFirstSHPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Compared as a full date and time, and saved without fractional seconds because of the
    ''' yyyy-MM-dd HH:mm:ss pattern.
    ''' </summary>
    Public Property FirstSHTime() As Date
        Get
            Return dtFirstSHTime
        End Get
        Set(ByVal Value As Date)
            If dtFirstSHTime <> Value Then
                dtFirstSHTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SecondSHFlag() As Integer
        Get
            Return lSecondSHFlag
        End Get
        Set(ByVal Value As Integer)
            If lSecondSHFlag <> Value Then
                lSecondSHFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SecondSHPersonNo() As String
        Get
            Return strSecondSHPersonNo
        End Get
        Set(ByVal Value As String)
            If strSecondSHPersonNo <> Value Then
                strSecondSHPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SecondSHTime() As Date
        Get
            Return dtSecondSHTime
        End Get
        Set(ByVal Value As Date)
            If dtSecondSHTime <> Value Then
                dtSecondSHTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property KPDepartmentNo() As String
        Get
            Return strKPDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strKPDepartmentNo <> Value Then
                strKPDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The IS...Flag columns clear to 0, are read with SB_MyVal and are written without a space
    ''' before the equals sign in the update. SQL treats both spellings the same.
    ''' </summary>
    Public Property ISFMSFlag() As Integer
        Get
            Return lISFMSFlag
        End Get
        Set(ByVal Value As Integer)
            If lISFMSFlag <> Value Then
                lISFMSFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ISTMSFlag() As Integer
        Get
            Return lISTMSFlag
        End Get
        Set(ByVal Value As Integer)
            If lISTMSFlag <> Value Then
                lISTMSFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ISWMSFlag() As Integer
        Get
            Return lISWMSFlag
        End Get
        Set(ByVal Value As Integer)
            If lISWMSFlag <> Value Then
                lISWMSFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ISCMSFlag() As Integer
        Get
            Return lISCMSFlag
        End Get
        Set(ByVal Value As Integer)
            If lISCMSFlag <> Value Then
                lISCMSFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ISFTMSFlag() As Integer
        Get
            Return lISFTMSFlag
        End Get
        Set(ByVal Value As Integer)
            If lISFTMSFlag <> Value Then
                lISFTMSFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Cleared to 0 and written without quotes, the same as ISOtherFlag2 below.
    ''' </summary>
    Public Property ISOtherFlag1() As Integer
        Get
            Return lISOtherFlag1
        End Get
        Set(ByVal Value As Integer)
            If lISOtherFlag1 <> Value Then
                lISOtherFlag1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ISOtherFlag2() As Integer
        Get
            Return lISOtherFlag2
        End Get
        Set(ByVal Value As Integer)
            If lISOtherFlag2 <> Value Then
                lISOtherFlag2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cleared to 0, read with SB_MyVal and written without quotes.
    ''' </summary>
    Public Property InvoiceSpecies() As Integer
        Get
            Return lInvoiceSpecies
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceSpecies <> Value Then
                lInvoiceSpecies = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InteriorInvoiceType() As Integer
        Get
            Return lInteriorInvoiceType
        End Get
        Set(ByVal Value As Integer)
            If lInteriorInvoiceType <> Value Then
                lInteriorInvoiceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' A cleared RedDate is written as the quoted ClearData default, like every other date, not as
    ''' NULL.
    ''' </summary>
    Public Property RedDate() As Date
        Get
            Return dtRedDate
        End Get
        Set(ByVal Value As Date)
            If dtRedDate <> Value Then
                dtRedDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' An Integer column despite its name, so sums with fractions cannot be held here.
    ''' </summary>
    Public Property Cumulativesum() As Integer
        Get
            Return lCumulativesum
        End Get
        Set(ByVal Value As Integer)
            If lCumulativesum <> Value Then
                lCumulativesum = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RedPersonNo() As String
        Get
            Return strRedPersonNo
        End Get
        Set(ByVal Value As String)
            If strRedPersonNo <> Value Then
                strRedPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared to 0. RedDate and RedPersonNo change only through their own setters.
    ''' </summary>
    Public Property RedFlag() As Integer
        Get
            Return lRedFlag
        End Get
        Set(ByVal Value As Integer)
            If lRedFlag <> Value Then
                lRedFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text, not a number: a value such as 42 is written quoted, and LoadDataFromDB reads it with
    ''' SB_MyTrim.
    ''' </summary>
    Public Property ReallnvID() As String
        Get
            Return strReallnvID
        End Get
        Set(ByVal Value As String)
            If strReallnvID <> Value Then
                strReallnvID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReallnvCode() As String
        Get
            Return strReallnvCode
        End Get
        Set(ByVal Value As String)
            If strReallnvCode <> Value Then
                strReallnvCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The three name columns are plain quoted text, separate from the person number columns above.
    ''' </summary>
    Public Property InvoiceIssuedPsnName() As String
        Get
            Return strInvoiceIssuedPsnName
        End Get
        Set(ByVal Value As String)
            If strInvoiceIssuedPsnName <> Value Then
                strInvoiceIssuedPsnName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCheckedPsnName() As String
        Get
            Return strInvoiceCheckedPsnName
        End Get
        Set(ByVal Value As String)
            If strInvoiceCheckedPsnName <> Value Then
                strInvoiceCheckedPsnName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCashPsnName() As String
        Get
            Return strInvoiceCashPsnName
        End Get
        Set(ByVal Value As String)
            If strInvoiceCashPsnName <> Value Then
                strInvoiceCashPsnName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quoted text, separate from PDFURL. Neither column is checked or derived from the other.
    ''' </summary>
    Public Property ServicePdfUrl() As String
        Get
            Return strServicePdfUrl
        End Get
        Set(ByVal Value As String)
            If strServicePdfUrl <> Value Then
                strServicePdfUrl = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from AccountCode. Changing AccountCode does not copy its old value here.
    ''' </summary>
    Public Property OldAccountCode() As String
        Get
            Return strOldAccountCode
        End Get
        Set(ByVal Value As String)
            If strOldAccountCode <> Value Then
                strOldAccountCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OldAccountCodeName() As String
        Get
            Return strOldAccountCodeName
        End Get
        Set(ByVal Value As String)
            If strOldAccountCodeName <> Value Then
                strOldAccountCodeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ServiceRedCode() As String
        Get
            Return strServiceRedCode
        End Get
        Set(ByVal Value As String)
            If strServiceRedCode <> Value Then
                strServiceRedCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held as text, unlike the Decimal amounts. It is written to SQL as a quoted string, not as a
    ''' number.
    ''' </summary>
    Public Property ServiceAmount() As String
        Get
            Return strServiceAmount
        End Get
        Set(ByVal Value As String)
            If strServiceAmount <> Value Then
                strServiceAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not derived from AccountCode. Both are stored and saved independently.
    ''' </summary>
    Public Property AccountCodeName() As String
        Get
            Return strAccountCodeName
        End Get
        Set(ByVal Value As String)
            If strAccountCodeName <> Value Then
                strAccountCodeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Cleared to 0, read with SB_MyVal and written without quotes, like TransFlag.
    ''' </summary>
    Public Property ServiceTransFlag() As Integer
        Get
            Return lServiceTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lServiceTransFlag <> Value Then
                lServiceTransFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' A String column like the others: read through SB_MyTrim and written quoted after
    ''' SB_FormatSQLString, so its content is stored as text of any shape.
    ''' </summary>
    Public Property SaveJosn() As String
        Get
            Return strSaveJosn
        End Get
        Set(ByVal Value As String)
            If strSaveJosn <> Value Then
                strSaveJosn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property USDTaxCode() As String
        Get
            Return strUSDTaxCode
        End Get
        Set(ByVal Value As String)
            If strUSDTaxCode <> Value Then
                strUSDTaxCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quoted text. The setter applies no format check.
    ''' </summary>
    Public Property USDEMail3() As String
        Get
            Return strUSDEMail3
        End Get
        Set(ByVal Value As String)
            If strUSDEMail3 <> Value Then
                strUSDEMail3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property USDBankCode() As String
        Get
            Return strUSDBankCode
        End Get
        Set(ByVal Value As String)
            If strUSDBankCode <> Value Then
                strUSDBankCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Also the last column read in LoadDataFromDB and the last field reset in ClearData.
    ''' </summary>
    Public Property USDBankName() As String
        Get
            Return strUSDBankName
        End Get
        Set(ByVal Value As String)
            If strUSDBankName <> Value Then
                strUSDBankName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads one row into this object. With no argument it reloads the current InvoiceID. A fresh
    ''' object has -1 and returns False at once, without touching the data or ErrorMessage.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error raised by the service calls below jumps to L1. The two key checks that
        ' follow run before any database call.
        On Error GoTo L1

        ' Example: after loading row 42, LoadFromDB() reloads row 42, while LoadFromDB(7) switches
        ' the object to row 7.
        If lKey < 0 Then lKey = lInvoiceID
        ' This second test fails only when InvoiceID is also negative. Any negative argument, not
        ' just the default -1, falls back to the current key: on an object holding row 42,
        ' LoadFromDB(-5) reloads row 42.
        If lKey < 0 Then Return False

        ' Set before any jump, so every path to L1 returns False.
        LoadFromDB = False

        ' The connection is tested on every load rather than once in SetService, so a service that
        ' has since disconnected gets the fixed message instead of a query.
        If G_objService.DB_IsConnect Then
            ' False here means no row has that key, or a column read failed. Both cases go to L1
            ' and clear the object.
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB fills every field except the key and the status, so both are set
                ' here.
                lInvoiceID = lKey
                LoadFromDB = True
            Else
                ' When a read failed, LoadDataFromDB has already appended its own error text. L1
                ' then appends ErrorToString() once more.
                GoTo L1
            End If
        Else
            ' Assignment, not append: this message replaces any earlier text in ErrorMessage
            ' before L1 adds ErrorToString().
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The object now matches the database. The first real change through a setter turns it
        ' into DirtyState.
        lObjStatus = SysObjStatusConstants.GhostState

        ' Leaves before L1, so a successful load keeps its fields and the GhostState set above.
        Exit Function
' Clearing means a failed load never leaves fields from a previous row, or a partly read row,
' behind. The object comes out in NewState with InvoiceID -1.
L1:
        ClearData()
        ' Runs after ClearData, which does not touch strErrorMsg, so the message survives the
        ' reset.
        strErrorMsg = strErrorMsg + ErrorToString()

    End Function

    ''' <summary>
    ''' Turns this object into an unsaved copy of row lKey, so the next SaveToDB inserts a new row
    ''' instead of updating the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' No error handler here. LoadFromDB catches and reports its own errors, and the rest of
        ' this function only assigns fields.
        Dim res As Boolean

        If lKey < 0 Then lKey = lInvoiceID
        ' As in LoadFromDB, any negative key falls back to the current InvoiceID. When both are
        ' negative, the copy is refused without a message.
        If lKey < 0 Then Return False

        ' Shortcut: the object already holds this unchanged row, so no read is needed. As on the
        ' reload path, InvoiceID drops to -1. A DirtyState object with the same key does not take
        ' this path. It is reloaded, so its unsaved edits are not carried into the copy.
        If lKey = lInvoiceID And lObjStatus = SysObjStatusConstants.GhostState Then
            ' Example: an unchanged object holding row 42, called with 42, keeps all its field
            ' values, and only its key and status change, to -1 and NewState.
            lInvoiceID = -1
            lObjStatus = SysObjStatusConstants.NewState
            Return True
        End If

        ' A failed LoadFromDB has already cleared the object, so a failed copy also loses the
        ' previous contents and leaves an empty NewState object.
        res = LoadFromDB(lKey)
        If res Then
            ' -1 marks "no row yet". The insert in SaveToDB assigns the real ID.
            lInvoiceID = -1
            lObjStatus = SysObjStatusConstants.NewState
            Return True
        Else
            ' ErrorMessage then holds whatever LoadFromDB appended.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its status. The function result stays False on every failure
    ''' path, because only the success branches set it.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        ' Errors raised by the SQL builders or the service calls jump to L1, and the function
        ' result is then still False.
        On Error GoTo L1

        ' Tested before the status, so a disconnected service makes even a GhostState object fail,
        ' though that object would need no write.
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' Example: a loaded object with one changed setter is in DirtyState and takes the
            ' update branch. A fresh object takes the insert branch, whatever has been set on it.
            Select Case lObjStatus
                Case SysObjStatusConstants.NewState
                    ' GetInsertSQL reads the fields as they are at this moment and leaves out
                    ' InvoiceID, so whatever key the object held before the insert plays no part.
                    strSQL = GetInsertSQL()
                    ' InvoiceID is overwritten with whatever the insert returns. When that is zero
                    ' or less, the status stays NewState, so calling SaveToDB again tries the
                    ' insert again.
                    lInvoiceID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Example: if the insert returns 57, the object holds InvoiceID 57 in
                    ' GhostState. If it returns 0, InvoiceID stays 0, not -1. If DB_GetInsertID
                    ' raises an error instead, the assignment never happens and InvoiceID keeps
                    ' its old value.
                    If lInvoiceID > 0 Then
                        ' After a successful insert the object counts as loaded, so later changes
                        ' produce updates to this new row.
                        lObjStatus = SysObjStatusConstants.GhostState
                        SaveToDB = True
                    Else
                        ' Assigned, not appended, so this replaces earlier text. L1 then appends
                        ' ErrorToString().
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' Every column is rewritten, not only the changed ones. Fields never loaded from
                ' the row would overwrite it with their cleared defaults.
                Case SysObjStatusConstants.DirtyState
                    ' The WHERE clause uses the current InvoiceID. Example: after LoadFromDB(42)
                    ' and one change through a setter, the statement ends in Where InvoiceID =42.
                    strSQL = GetUpdateSQL()
                    ' On failure the status stays DirtyState, so a retry sends the update again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' Only a reported success clears the pending change, after which the
                        ' object counts as matching the row again.
                        lObjStatus = SysObjStatusConstants.GhostState
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' No changes since the last load or save, so there is no round trip, and the
                ' result is still True.
                Case SysObjStatusConstants.GhostState
                    SaveToDB = True
                ' BranchState, and any other value, is refused with an error message. The setters
                ' never move an object out of BranchState.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            ' As in LoadFromDB, the connection message replaces any earlier error text.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Every success branch arrives here with the result already set to True.
        Exit Function
L1:
        ' Each failed call passes through here once, so it adds one ErrorToString() result after
        ' any fixed message.
        strErrorMsg = strErrorMsg + ErrorToString()

    End Function


    ''' <summary>
    ''' Deletes row lKey, or the current row when no key is given. The object is cleared afterwards
    ''' even when lKey is not this object's own InvoiceID.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' The negative-key check below exits without reaching L1, so that path adds no
        ' ErrorToString() text.
        On Error GoTo L1

        ' A fresh or cleared object has InvoiceID -1, so Delete() with no key fails here and
        ' issues no statement.
        If lKey < 0 Then lKey = lInvoiceID
        ' Example: on an object holding row 42, both Delete() and Delete(-3) delete row 42. On a
        ' fresh object both stop here.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' Confirms the row exists before deleting it. As a side effect it overwrites this object's
        ' fields with that row's values, but not InvoiceID or the status.
        If Not LoadDataFromDB(lKey) Then
            ' This assignment replaces whatever LoadDataFromDB appended on a read error. The
            ' object is not cleared on this path, so after a failed read some fields can hold
            ' values from row lKey.
            strErrorMsg = "LoadDataFromDB错误!"
            ' Returns directly, so neither L1 nor ClearData runs and the status stays as it was.
            Return False
        End If

        ' Tested only after the row has been read, so the existence check above runs before the
        ' connection state is examined.
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' lKey is an Integer, so the WHERE clause holds only a number.
            strSQL = "Delete From SvcInvoice " & "Where InvoiceID= " & lKey
            ' Example: Delete(42) sends Delete From SvcInvoice Where InvoiceID= 42. A False result
            ' from the service leads to the fixed message and L1.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' NewState is set here, and ClearData below sets it again while also resetting the
                ' fields and the key.
                lObjStatus = SysObjStatusConstants.NewState
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            Delete = True
        Else
            ' Assigned, so it replaces any earlier text in ErrorMessage.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Resets to an empty NewState object with InvoiceID -1. Saving it afterwards would insert
        ' a new, empty row.
        ClearData()

        ' Skips L1, so a successful delete ends with a cleared object and True.
        Exit Function
L1:
        ' ClearData does not run on this path, so a failed delete keeps the fields loaded from row
        ' lKey and the status from before the call.
        strErrorMsg = strErrorMsg + ErrorToString()
    End Function

    ''' <summary>
    ''' Copies every column of row lKey into the fields, except InvoiceID and the status, which the
    ''' callers set. When no row matches, it returns False and leaves the fields unchanged. An error
    ''' partway through leaves the fields partly overwritten, which is why LoadFromDB clears them on
    ''' failure.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' The handler covers the query as well as the column reads, so a failing DB_ExecSelectSQL
        ' also ends at L0 with False.
        On Error GoTo L0

        ' An ADODB Recordset. Only its current row is read, so if several rows matched the key,
        ' the others would be ignored.
        Dim rs As Recordset
        ' lKey is an Integer, so the query text holds only a number. The field names read below
        ' must match the table's column names, or the read fails and jumps to L0.
        rs = G_objService.DB_ExecSelectSQL("Select * From SvcInvoice Where InvoiceID= " & lKey, False)
        ' EOF right after the query means no row matched. This path adds no text to ErrorMessage,
        ' so LoadFromDB's L1 appends only ErrorToString(), and Delete supplies its own message.
        If rs.EOF Then
            LoadDataFromDB = False
            Exit Function
        End If

        ' Set before the reads, because L0 turns it back to False if any of them fails.
        LoadDataFromDB = True
        ' Fields are assigned directly, not through the properties, so loading never calls
        ' ChangeObjStatus and the caller sets the status afterwards. The helper matches the
        ' field's type: SB_MyVal for Integer and Decimal, SB_MyTrim for String, DB_MyDate for
        ' Date.
        lOrderBillID =  G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        lHBillID =  G_objService.SB_MyVal(rs.Fields("HBillID").Value)
        lOrderQuantityID =  G_objService.SB_MyVal(rs.Fields("OrderQuantityID").Value)
        lOrderPortID =  G_objService.SB_MyVal(rs.Fields("OrderPortID").Value)
        lOrderSeaID =  G_objService.SB_MyVal(rs.Fields("OrderSeaID").Value)
        lOrderVslvoyageID =  G_objService.SB_MyVal(rs.Fields("OrderVslvoyageID").Value)
        ' Each lookup is by column name, so the order of these reads does not have to follow the
        ' column order of the table.
        strAccountCode =  G_objService.SB_MyTrim(rs.Fields("AccountCode").Value)
        strInvoiceCode =  G_objService.SB_MyTrim(rs.Fields("InvoiceCode").Value)
        strCallCode =  G_objService.SB_MyTrim(rs.Fields("CallCode").Value)
        strCheckCode =  G_objService.SB_MyTrim(rs.Fields("CheckCode").Value)
        strSubAccountCode =  G_objService.SB_MyTrim(rs.Fields("SubAccountCode").Value)
        strAccountObjectNo =  G_objService.SB_MyTrim(rs.Fields("AccountObjectNo").Value)
        strTitleObjectNo =  G_objService.SB_MyTrim(rs.Fields("TitleObjectNo").Value)
        strObjectName =  G_objService.SB_MyTrim(rs.Fields("ObjectName").Value)
        ' A Decimal column read with SB_MyVal, the same as the Integer ones. The Decimal field
        ' holds the result.
        cTotalFeeAmount = G_objService.SB_MyVal(rs.Fields("TotalFeeAmount").Value)
        lAccountType =  G_objService.SB_MyVal(rs.Fields("AccountType").Value)
        lCurrencyType =  G_objService.SB_MyVal(rs.Fields("CurrencyType").Value)
        lCreditDebitType =  G_objService.SB_MyVal(rs.Fields("CreditDebitType").Value)
        lAccBillPayType =  G_objService.SB_MyVal(rs.Fields("AccBillPayType").Value)
        lAccountPayType = G_objService.SB_MyVal(rs.Fields("AccountPayType").Value)
        lStatusInvoiceType =  G_objService.SB_MyVal(rs.Fields("StatusInvoiceType").Value)
        strInvoiceNote =  G_objService.SB_MyTrim(rs.Fields("InvoiceNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo =  G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rs.Fields("LatestDate").Value)
        strLatestPersonNo =  G_objService.SB_MyTrim(rs.Fields("LatestPersonNo").Value)
        lPrintFlag =  G_objService.SB_MyVal(rs.Fields("PrintFlag").Value)
        dtPrintDate = G_objService.DB_MyDate(rs.Fields("PrintDate").Value)
        strPrintPersonNo =  G_objService.SB_MyTrim(rs.Fields("PrintPersonNo").Value)
        strClassNo =  G_objService.SB_MyTrim(rs.Fields("ClassNo").Value)
        strDepartmentNo =  G_objService.SB_MyTrim(rs.Fields("DepartmentNo").Value)
        strInvoHBLCode =  G_objService.SB_MyTrim(rs.Fields("InvoHBLCode").Value)
        lCheckFlag =  G_objService.SB_MyVal(rs.Fields("CheckFlag").Value)
        dtCheckDate = G_objService.DB_MyDate(rs.Fields("CheckDate").Value)
        strCheckPersonNo =  G_objService.SB_MyTrim(rs.Fields("CheckPersonNo").Value)
        lReceiveFlag =  G_objService.SB_MyVal(rs.Fields("ReceiveFlag").Value)
        dtReceiveDate = G_objService.DB_MyDate(rs.Fields("ReceiveDate").Value)
        strReceivePersonNo =  G_objService.SB_MyTrim(rs.Fields("ReceivePersonNo").Value)
        lOverFlag = G_objService.SB_MyVal(rs.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rs.Fields("OverDate").Value)
        strOverPersonNo =  G_objService.SB_MyTrim(rs.Fields("OverPersonNo").Value)
        cOverFeeAmount = G_objService.SB_MyVal(rs.Fields("OverFeeAmount").Value)
        lInvoiceType =  G_objService.SB_MyVal(rs.Fields("InvoiceType").Value)
        strCancelNote =  G_objService.SB_MyTrim(rs.Fields("CancelNote").Value)
        lTransFlag =  G_objService.SB_MyVal(rs.Fields("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(rs.Fields("TransDate").Value)
        strCustomerCode =  G_objService.SB_MyTrim(rs.Fields("CustomerCode").Value)
        strSalesNo =  G_objService.SB_MyTrim(rs.Fields("SalesNo").Value)
        cUSDExchangeRate =  G_objService.SB_MyVal(rs.Fields("USDExchangeRate").Value)
        strDRCode =  G_objService.SB_MyTrim(rs.Fields("DRCode").Value)
        strBLCode =  G_objService.SB_MyTrim(rs.Fields("BLCode").Value)
        strVessleName =  G_objService.SB_MyTrim(rs.Fields("VessleName").Value)
        strVoyage =  G_objService.SB_MyTrim(rs.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rs.Fields("ShippingDate").Value)
        strConNote =  G_objService.SB_MyTrim(rs.Fields("ConNote").Value)
        strCargoNameC = G_objService.SB_MyTrim(rs.Fields("CargoNameC").Value)
        strLoadingPortName =  G_objService.SB_MyTrim(rs.Fields("LoadingPortName").Value)
        strDeliveryPortName =  G_objService.SB_MyTrim(rs.Fields("DeliveryPortName").Value)
        cQtyCount =  G_objService.SB_MyVal(rs.Fields("QtyCount").Value)
        cWTCount =  G_objService.SB_MyVal(rs.Fields("WTCount").Value)
        cVolCount =  G_objService.SB_MyVal(rs.Fields("VolCount").Value)
        strPackage =  G_objService.SB_MyTrim(rs.Fields("Package").Value)
        strPrintFeeName =  G_objService.SB_MyTrim(rs.Fields("PrintFeeName").Value)
        cTotalTaxAmount =  G_objService.SB_MyVal(rs.Fields("TotalTaxAmount").Value)
        cTaxRate =  G_objService.SB_MyVal(rs.Fields("TaxRate").Value)
        strSectionNo =  G_objService.SB_MyTrim(rs.Fields("SectionNo").Value)
        strVATNote =  G_objService.SB_MyTrim(rs.Fields("VATNote").Value)
        lItemAccType =  G_objService.SB_MyVal(rs.Fields("ItemAccType").Value)
        strLTPersonNo =  G_objService.SB_MyTrim(rs.Fields("LTPersonNo").Value)
        dtLTDate = G_objService.DB_MyDate(rs.Fields("LTDate").Value)
        ' InvoiceDate and VoyageDate are declared DateTime, the same type as Date, so the same
        ' DB_MyDate read serves them.
        dtInvoiceDate = G_objService.DB_MyDate(rs.Fields("InvoiceDate").Value)
        strInvoSales =  G_objService.SB_MyTrim(rs.Fields("InvoSales").Value)
        dtVoyageDate = G_objService.DB_MyDate(rs.Fields("VoyageDate").Value)
        strJOBNO =  G_objService.SB_MyTrim(rs.Fields("JOBNO").Value)
        strInvoiceName = G_objService.SB_MyTrim(rs.Fields("InvoiceName").Value)
        cUnitPrice = G_objService.SB_MyVal(rs.Fields("UnitPrice").Value)
        lUnitNum = G_objService.SB_MyVal(rs.Fields("UnitNum").Value)
        cTaxAmount = G_objService.SB_MyVal(rs.Fields("TaxAmount").Value)
        strOverObject = G_objService.SB_MyTrim(rs.Fields("OverObject").Value)
        lApplyFlag = G_objService.SB_MyVal(rs.Fields("ApplyFlag").Value)
        dtApplyDate = G_objService.DB_MyDate(rs.Fields("ApplyDate").Value)
        strApplyPersonNo = G_objService.SB_MyTrim(rs.Fields("ApplyPersonNo").Value)
        lDeleteFlag = G_objService.SB_MyVal(rs.Fields("DeleteFlag").Value)
        dtDeleteDate = G_objService.DB_MyDate(rs.Fields("DeleteDate").Value)
        strDeletePersonNo = G_objService.SB_MyTrim(rs.Fields("DeletePersonNo").Value)
        strTransPersonNo =  G_objService.SB_MyTrim(rs.Fields("TransPersonNo").Value)
        strPDFURL =  G_objService.SB_MyTrim(rs.Fields("PDFURL").Value)
        ' OldInvoID clears to -1, but here it takes whatever SB_MyVal returns for the column, like
        ' any other Integer.
        lOldInvoID =  G_objService.SB_MyVal(rs.Fields("OldInvoID").Value)
        lSendType =  G_objService.SB_MyVal(rs.Fields("SendType").Value)
        lInnerType =  G_objService.SB_MyVal(rs.Fields("InnerType").Value)
        strTaxCode =  G_objService.SB_MyTrim(rs.Fields("TaxCode").Value)
        strTaxAddress =  G_objService.SB_MyTrim(rs.Fields("TaxAddress").Value)
        strRMBBankCode =  G_objService.SB_MyTrim(rs.Fields("RMBBankCode").Value)
        strRMBBankName =  G_objService.SB_MyTrim(rs.Fields("RMBBankName").Value)
        lBankType =  G_objService.SB_MyVal(rs.Fields("BankType").Value)
        lBRIVEVIOType =  G_objService.SB_MyVal(rs.Fields("BRIVEVIOType").Value)
        lRefFlag =  G_objService.SB_MyVal(rs.Fields("RefFlag").Value)
        strRefNote =  G_objService.SB_MyTrim(rs.Fields("RefNote").Value)
        strChkNoteFlowCode =  G_objService.SB_MyTrim(rs.Fields("ChkNoteFlowCode").Value)
        lInvoModeFlag =  G_objService.SB_MyVal(rs.Fields("InvoModeFlag").Value)
        lFirstSHFlag =  G_objService.SB_MyVal(rs.Fields("FirstSHFlag").Value)
        strFirstSHPersonNo =  G_objService.SB_MyTrim(rs.Fields("FirstSHPersonNo").Value)
        dtFirstSHTime = G_objService.DB_MyDate(rs.Fields("FirstSHTime").Value)
        lSecondSHFlag =  G_objService.SB_MyVal(rs.Fields("SecondSHFlag").Value)
        strSecondSHPersonNo =  G_objService.SB_MyTrim(rs.Fields("SecondSHPersonNo").Value)
        dtSecondSHTime = G_objService.DB_MyDate(rs.Fields("SecondSHTime").Value)
        strKPDepartmentNo =  G_objService.SB_MyTrim(rs.Fields("KPDepartmentNo").Value)

        ' The flag columns from here on follow the same pattern. A new column needs its field, its
        ' property, a read here, an entry in both SQL builders and a default in ClearData.
        lISFMSFlag =  G_objService.SB_MyVal(rs.Fields("ISFMSFlag").Value)
        lISTMSFlag =  G_objService.SB_MyVal(rs.Fields("ISTMSFlag").Value)
        lISWMSFlag =  G_objService.SB_MyVal(rs.Fields("ISWMSFlag").Value)
        lISCMSFlag =  G_objService.SB_MyVal(rs.Fields("ISCMSFlag").Value)
        lISFTMSFlag =  G_objService.SB_MyVal(rs.Fields("ISFTMSFlag").Value)
        lISOtherFlag1 =  G_objService.SB_MyVal(rs.Fields("ISOtherFlag1").Value)
        lISOtherFlag2 =  G_objService.SB_MyVal(rs.Fields("ISOtherFlag2").Value)
        lInvoiceSpecies =  G_objService.SB_MyVal(rs.Fields("InvoiceSpecies").Value)
        lInteriorInvoiceType = G_objService.SB_MyVal(rs.Fields("InteriorInvoiceType").Value)
        dtRedDate = G_objService.DB_MyDate(rs.Fields("RedDate").Value)
        lCumulativesum =  G_objService.SB_MyVal(rs.Fields("Cumulativesum").Value)
        strRedPersonNo =  G_objService.SB_MyTrim(rs.Fields("RedPersonNo").Value)
        lRedFlag =  G_objService.SB_MyVal(rs.Fields("RedFlag").Value)
        ' ReallnvID is a String field, so it uses SB_MyTrim even though its name ends in ID.
        strReallnvID =  G_objService.SB_MyTrim(rs.Fields("ReallnvID").Value)
        strReallnvCode =  G_objService.SB_MyTrim(rs.Fields("ReallnvCode").Value)
        strInvoiceIssuedPsnName =  G_objService.SB_MyTrim(rs.Fields("InvoiceIssuedPsnName").Value)
        strInvoiceCheckedPsnName =  G_objService.SB_MyTrim(rs.Fields("InvoiceCheckedPsnName").Value)
        strInvoiceCashPsnName =  G_objService.SB_MyTrim(rs.Fields("InvoiceCashPsnName").Value)
        strServicePdfUrl =  G_objService.SB_MyTrim(rs.Fields("ServicePdfUrl").Value)
        strOldAccountCode =  G_objService.SB_MyTrim(rs.Fields("OldAccountCode").Value)
        strOldAccountCodeName =  G_objService.SB_MyTrim(rs.Fields("OldAccountCodeName").Value)
        strServiceRedCode =  G_objService.SB_MyTrim(rs.Fields("ServiceRedCode").Value)
        ' ServiceAmount is also read as text, with SB_MyTrim, matching its String property.
        strServiceAmount =  G_objService.SB_MyTrim(rs.Fields("ServiceAmount").Value)
        strAccountCodeName =  G_objService.SB_MyTrim(rs.Fields("AccountCodeName").Value)
        lServiceTransFlag =  G_objService.SB_MyVal(rs.Fields("ServiceTransFlag").Value)
        strSaveJosn =  G_objService.SB_MyTrim(rs.Fields("SaveJosn").Value)
        strUSDTaxCode =  G_objService.SB_MyTrim(rs.Fields("USDTaxCode").Value)
        strUSDEMail3 =  G_objService.SB_MyTrim(rs.Fields("USDEMail3").Value)
        strUSDBankCode =  G_objService.SB_MyTrim(rs.Fields("USDBankCode").Value)
        ' The last read. Reaching the Exit Function below means every named column was found and
        ' converted.
        strUSDBankName =  G_objService.SB_MyTrim(rs.Fields("USDBankName").Value)


        ' Leaves before L0, keeping the True set earlier.
        Exit Function

' Any failed column read or conversion above ends here with False.
L0:
        ' Appends rather than assigns, so any text already in ErrorMessage stays in front of this
        ' error.
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False

    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets every column from the fields, keyed by InvoiceID. Strings go
    ''' through SB_FormatSQLString and are wrapped in quotes. Numbers are written bare. Dates use
    ''' "yyyy-MM-dd HH:mm:ss", so a cleared date is written as '1900-01-01 00:00:00'.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        ' Builds the statement from the fields alone. It reads no status and can be called on any
        ' object, including one in GhostState, without changing it.
        Dim strSQL As String
        ' Example of the result for a cleared object: Update SvcInvoice Set OrderBillID
        ' =-1,HBillID =-1,OrderQuantityID =-1, and so on through USDBankName, ending with Where
        ' InvoiceID =-1.
        strSQL = "Update SvcInvoice Set "

        ' InvoiceID is not in the SET list. It is only used in the WHERE clause.
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "OrderQuantityID =" & lOrderQuantityID & ","
        strSQL = strSQL & "OrderPortID =" & lOrderPortID & ","
        strSQL = strSQL & "OrderSeaID =" & lOrderSeaID & ","
        strSQL = strSQL & "OrderVslvoyageID =" & lOrderVslvoyageID & ","
        ' String items take the form AccountCode =, a single quote, whatever SB_FormatSQLString
        ' returns, then a closing quote and a comma. The quotes are added here, not by that
        ' function.
        strSQL = strSQL & "AccountCode ='" & G_objService.SB_FormatSQLString(strAccountCode) & "',"
        strSQL = strSQL & "InvoiceCode ='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "CallCode ='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "CheckCode ='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "SubAccountCode ='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strSQL = strSQL & "AccountObjectNo ='" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
        strSQL = strSQL & "TitleObjectNo ='" & G_objService.SB_FormatSQLString(strTitleObjectNo) & "',"
        strSQL = strSQL & "ObjectName ='" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        ' Decimal items are joined without quotes, using the Decimal's string form.
        strSQL = strSQL & "TotalFeeAmount =" & cTotalFeeAmount & ","
        strSQL = strSQL & "AccountType =" & lAccountType & ","
        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
        strSQL = strSQL & "CreditDebitType =" & lCreditDebitType & ","
        strSQL = strSQL & "AccBillPayType =" & lAccBillPayType & ","
        strSQL = strSQL & "AccountPayType =" & lAccountPayType & ","
        strSQL = strSQL & "StatusInvoiceType =" & lStatusInvoiceType & ","
        strSQL = strSQL & "InvoiceNote ='" & G_objService.SB_FormatSQLString(strInvoiceNote) & "',"
        ' Dates are written inside quotes in the fixed pattern yyyy-MM-dd HH:mm:ss, which has no
        ' fractional seconds, so a time with milliseconds is saved to the whole second.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "PrintFlag =" & lPrintFlag & ","
        strSQL = strSQL & "PrintDate ='" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PrintPersonNo ='" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strSQL = strSQL & "ClassNo ='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "InvoHBLCode ='" & G_objService.SB_FormatSQLString(strInvoHBLCode) & "',"
        strSQL = strSQL & "CheckFlag =" & lCheckFlag & ","
        strSQL = strSQL & "CheckDate ='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckPersonNo ='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "ReceiveFlag =" & lReceiveFlag & ","
        strSQL = strSQL & "ReceiveDate ='" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReceivePersonNo ='" & G_objService.SB_FormatSQLString(strReceivePersonNo) & "',"
        strSQL = strSQL & "OverFlag =" & lOverFlag & ","
        strSQL = strSQL & "OverDate ='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo ='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "OverFeeAmount =" & cOverFeeAmount & ","
        strSQL = strSQL & "InvoiceType =" & lInvoiceType & ","
        strSQL = strSQL & "CancelNote ='" & G_objService.SB_FormatSQLString(strCancelNote) & "',"
        strSQL = strSQL & "TransFlag =" & lTransFlag & ","
        strSQL = strSQL & "TransDate ='" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomerCode ='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "SalesNo ='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "USDExchangeRate =" & cUSDExchangeRate & ","
        strSQL = strSQL & "DRCode ='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strSQL = strSQL & "BLCode ='" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "VessleName ='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage ='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate ='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConNote ='" & G_objService.SB_FormatSQLString(strConNote) & "',"
        strSQL = strSQL & "CargoNameC ='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "LoadingPortName ='" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        strSQL = strSQL & "DeliveryPortName ='" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSQL = strSQL & "QtyCount =" & cQtyCount & ","
        strSQL = strSQL & "WTCount =" & cWTCount & ","
        strSQL = strSQL & "VolCount =" & cVolCount & ","
        strSQL = strSQL & "Package ='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "PrintFeeName ='" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strSQL = strSQL & "TotalTaxAmount =" & cTotalTaxAmount & ","
        strSQL = strSQL & "TaxRate =" & cTaxRate & ","
        strSQL = strSQL & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "VATNote ='" & G_objService.SB_FormatSQLString(strVATNote) & "',"
        strSQL = strSQL & "ItemAccType =" & lItemAccType & ","
        strSQL = strSQL & "LTPersonNo ='" & G_objService.SB_FormatSQLString(strLTPersonNo) & "',"
        strSQL = strSQL & "LTDate ='" & Format(dtLTDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InvoiceDate ='" & Format(dtInvoiceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InvoSales ='" & G_objService.SB_FormatSQLString(strInvoSales) & "',"
        strSQL = strSQL & "VoyageDate ='" & Format(dtVoyageDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "JOBNO ='" & G_objService.SB_FormatSQLString(strJOBNO) & "',"
        strSQL = strSQL & "InvoiceName ='" & G_objService.SB_FormatSQLString(strInvoiceName) & "',"
        strSQL = strSQL & "UnitPrice =" & cUnitPrice & ","
        strSQL = strSQL & "UnitNum =" & lUnitNum & ","
        strSQL = strSQL & "TaxAmount =" & cTaxAmount & ","
        strSQL = strSQL & "OverObject ='" & G_objService.SB_FormatSQLString(strOverObject) & "',"
        strSQL = strSQL & "ApplyFlag =" & lApplyFlag & ","
        strSQL = strSQL & "ApplyDate ='" & Format(dtApplyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ApplyPersonNo ='" & G_objService.SB_FormatSQLString(strApplyPersonNo) & "',"
        strSQL = strSQL & "DeleteFlag =" & lDeleteFlag & ","
        strSQL = strSQL & "DeleteDate ='" & Format(dtDeleteDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DeletePersonNo ='" & G_objService.SB_FormatSQLString(strDeletePersonNo) & "',"
        strSQL = strSQL & "TransPersonNo ='" & G_objService.SB_FormatSQLString(strTransPersonNo) & "',"
        strSQL = strSQL & "PDFURL ='" & G_objService.SB_FormatSQLString(strPDFURL) & "',"
        strSQL = strSQL & "OldInvoID =" & lOldInvoID & ","
        strSQL = strSQL & "SendType =" & lSendType & ","
        strSQL = strSQL & "InnerType =" & lInnerType & ","
        strSQL = strSQL & "TaxCode ='" & G_objService.SB_FormatSQLString(strTaxCode) & "',"
        strSQL = strSQL & "TaxAddress ='" & G_objService.SB_FormatSQLString(strTaxAddress) & "',"
        strSQL = strSQL & "RMBBankCode ='" & G_objService.SB_FormatSQLString(strRMBBankCode) & "',"
        strSQL = strSQL & "RMBBankName ='" & G_objService.SB_FormatSQLString(strRMBBankName) & "',"
        strSQL = strSQL & "BankType =" & lBankType & ","
        strSQL = strSQL & "BRIVEVIOType =" & lBRIVEVIOType & ","
        strSQL = strSQL & "RefFlag =" & lRefFlag & ","
        strSQL = strSQL & "RefNote ='" & G_objService.SB_FormatSQLString(strRefNote) & "',"
        strSQL = strSQL & "ChkNoteFlowCode ='" & G_objService.SB_FormatSQLString(strChkNoteFlowCode) & "',"
        strSQL = strSQL & "InvoModeFlag =" & lInvoModeFlag & ","
        strSQL = strSQL & "FirstSHFlag =" & lFirstSHFlag & ","
        strSQL = strSQL & "FirstSHPersonNo ='" & G_objService.SB_FormatSQLString(strFirstSHPersonNo) & "',"
        strSQL = strSQL & "FirstSHTime ='" & Format(dtFirstSHTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SecondSHFlag =" & lSecondSHFlag & ","
        strSQL = strSQL & "SecondSHPersonNo ='" & G_objService.SB_FormatSQLString(strSecondSHPersonNo) & "',"
        strSQL = strSQL & "SecondSHTime ='" & Format(dtSecondSHTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "KPDepartmentNo ='" & G_objService.SB_FormatSQLString(strKPDepartmentNo) & "',"
        ' From here the flag items have no space before the equals sign; the SQL reads the same
        ' either way.
        strSQL = strSQL & "ISFMSFlag=" & lISFMSFlag & ","
        strSQL = strSQL & "ISTMSFlag=" & lISTMSFlag & ","
        strSQL = strSQL & "ISWMSFlag=" & lISWMSFlag & ","
        strSQL = strSQL & "ISCMSFlag=" & lISCMSFlag & ","
        strSQL = strSQL & "ISFTMSFlag=" & lISFTMSFlag & ","
        strSQL = strSQL & "ISOtherFlag1=" & lISOtherFlag1 & ","
        strSQL = strSQL & "ISOtherFlag2=" & lISOtherFlag2 & ","
        strSQL = strSQL & "InvoiceSpecies=" & lInvoiceSpecies & ","
        strSQL = strSQL & "InteriorInvoiceType=" & lInteriorInvoiceType & ","
        strSQL = strSQL & "RedDate='" & Format(dtRedDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Cumulativesum=" & lCumulativesum & ","
        strSQL = strSQL & "RedPersonNo ='" & G_objService.SB_FormatSQLString(strRedPersonNo) & "',"
        strSQL = strSQL & "RedFlag =" & lRedFlag & ","
        strSQL = strSQL & "ReallnvID ='" & G_objService.SB_FormatSQLString(strReallnvID) & "',"
        strSQL = strSQL & "ReallnvCode ='" & G_objService.SB_FormatSQLString(strReallnvCode) & "',"
        strSQL = strSQL & "InvoiceIssuedPsnName ='" & G_objService.SB_FormatSQLString(strInvoiceIssuedPsnName) & "',"
        strSQL = strSQL & "InvoiceCheckedPsnName ='" & G_objService.SB_FormatSQLString(strInvoiceCheckedPsnName) & "',"
        strSQL = strSQL & "InvoiceCashPsnName ='" & G_objService.SB_FormatSQLString(strInvoiceCashPsnName) & "',"
        strSQL = strSQL & "ServicePdfUrl ='" & G_objService.SB_FormatSQLString(strServicePdfUrl) & "',"
        strSQL = strSQL & "OldAccountCode ='" & G_objService.SB_FormatSQLString(strOldAccountCode) & "',"
        strSQL = strSQL & "OldAccountCodeName ='" & G_objService.SB_FormatSQLString(strOldAccountCodeName) & "',"
        strSQL = strSQL & "ServiceRedCode ='" & G_objService.SB_FormatSQLString(strServiceRedCode) & "',"
        strSQL = strSQL & "ServiceAmount ='" & G_objService.SB_FormatSQLString(strServiceAmount) & "',"
        strSQL = strSQL & "AccountCodeName ='" & G_objService.SB_FormatSQLString(strAccountCodeName) & "',"
        strSQL = strSQL & "ServiceTransFlag =" & lServiceTransFlag & ","
        strSQL = strSQL & "SaveJosn ='" & G_objService.SB_FormatSQLString(strSaveJosn) & "',"
        strSQL = strSQL & "USDTaxCode ='" & G_objService.SB_FormatSQLString(strUSDTaxCode) & "',"
        strSQL = strSQL & "USDEMail3 ='" & G_objService.SB_FormatSQLString(strUSDEMail3) & "',"
        strSQL = strSQL & "USDBankCode ='" & G_objService.SB_FormatSQLString(strUSDBankCode) & "',"
        ' Last item, so no trailing comma. A column appended after it needs a comma added here.
        strSQL = strSQL & "USDBankName ='" & G_objService.SB_FormatSQLString(strUSDBankName) & "'"

        ' With InvoiceID -1, as on a new or cleared object, this matches no row.
        strSQL = strSQL & " Where InvoiceID =" & lInvoiceID

        ' The text is returned, not executed. SaveToDB sends it through DB_ExecUpdateSQL.
        GetUpdateSQL = strSQL
    End Function


    ''' <summary>
    ''' Builds an INSERT of every column except InvoiceID, which the database generates and
    ''' DB_GetInsertID returns. The column list and the value list must stay in the same order and
    ''' have the same length. The nth value goes into the nth column.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column list is built first, then the value list, both from fixed text and the
        ' current field values. For a cleared object the values start with
        ' Values(-1,-1,-1,-1,-1,-1, followed by the quoted string columns.
        strSQL = "Insert Into SvcInvoice ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderQuantityID,"
        strSQL = strSQL & "OrderPortID,"
        strSQL = strSQL & "OrderSeaID,"
        strSQL = strSQL & "OrderVslvoyageID,"
        strSQL = strSQL & "AccountCode,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "CallCode,"
        strSQL = strSQL & "CheckCode,"
        strSQL = strSQL & "SubAccountCode,"
        strSQL = strSQL & "AccountObjectNo,"
        strSQL = strSQL & "TitleObjectNo,"
        strSQL = strSQL & "ObjectName,"
        strSQL = strSQL & "TotalFeeAmount,"
        strSQL = strSQL & "AccountType,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "CreditDebitType,"
        strSQL = strSQL & "AccBillPayType,"
        strSQL = strSQL & "AccountPayType,"
        strSQL = strSQL & "StatusInvoiceType,"
        strSQL = strSQL & "InvoiceNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "PrintFlag,"
        strSQL = strSQL & "PrintDate,"
        strSQL = strSQL & "PrintPersonNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "InvoHBLCode,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "ReceiveFlag,"
        strSQL = strSQL & "ReceiveDate,"
        strSQL = strSQL & "ReceivePersonNo,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "OverFeeAmount,"
        strSQL = strSQL & "InvoiceType,"
        strSQL = strSQL & "CancelNote,"
        strSQL = strSQL & "TransFlag,"
        strSQL = strSQL & "TransDate,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "USDExchangeRate,"
        strSQL = strSQL & "DRCode,"
        strSQL = strSQL & "BLCode,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "ConNote,"
        strSQL = strSQL & "CargoNameC,"
        strSQL = strSQL & "LoadingPortName,"
        strSQL = strSQL & "DeliveryPortName,"
        strSQL = strSQL & "QtyCount,"
        strSQL = strSQL & "WTCount,"
        strSQL = strSQL & "VolCount,"
        strSQL = strSQL & "Package,"
        strSQL = strSQL & "PrintFeeName,"
        strSQL = strSQL & "TotalTaxAmount,"
        strSQL = strSQL & "TaxRate,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "VATNote,"
        strSQL = strSQL & "ItemAccType,"
        strSQL = strSQL & "LTPersonNo,"
        strSQL = strSQL & "LTDate,"
        strSQL = strSQL & "InvoiceDate,"
        strSQL = strSQL & "InvoSales,"
        strSQL = strSQL & "VoyageDate,"
        strSQL = strSQL & "JOBNO,"
        strSQL = strSQL & "InvoiceName,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "UnitNum,"
        strSQL = strSQL & "TaxAmount,"
        strSQL = strSQL & "OverObject,"
        strSQL = strSQL & "ApplyFlag,"
        strSQL = strSQL & "ApplyDate,"
        strSQL = strSQL & "ApplyPersonNo,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "DeleteDate,"
        strSQL = strSQL & "DeletePersonNo,"
        strSQL = strSQL & "TransPersonNo,"
        strSQL = strSQL & "PDFURL,"
        strSQL = strSQL & "OldInvoID,"
        strSQL = strSQL & "SendType,"
        strSQL = strSQL & "InnerType,"
        strSQL = strSQL & "TaxCode,"
        strSQL = strSQL & "TaxAddress,"
        strSQL = strSQL & "RMBBankCode,"
        strSQL = strSQL & "RMBBankName,"
        strSQL = strSQL & "BankType,"
        strSQL = strSQL & "BRIVEVIOType,"
        strSQL = strSQL & "RefFlag,"
        strSQL = strSQL & "RefNote,"
        strSQL = strSQL & "ChkNoteFlowCode,"
        strSQL = strSQL & "InvoModeFlag,"
        strSQL = strSQL & "FirstSHFlag,"
        strSQL = strSQL & "FirstSHPersonNo,"
        strSQL = strSQL & "FirstSHTime,"
        strSQL = strSQL & "SecondSHFlag,"
        strSQL = strSQL & "SecondSHPersonNo,"
        strSQL = strSQL & "SecondSHTime,"
        strSQL = strSQL & "KPDepartmentNo,"
        strSQL = strSQL & "ISFMSFlag,"
        strSQL = strSQL & "ISTMSFlag,"
        strSQL = strSQL & "ISWMSFlag,"
        strSQL = strSQL & "ISCMSFlag,"
        strSQL = strSQL & "ISFTMSFlag,"
        strSQL = strSQL & "ISOtherFlag1,"
        strSQL = strSQL & "ISOtherFlag2,"
        strSQL = strSQL & "InvoiceSpecies,"
        strSQL = strSQL & "InteriorInvoiceType,"
        strSQL = strSQL & "RedDate,"
        strSQL = strSQL & "Cumulativesum,"
        strSQL = strSQL & "RedPersonNo,"
        strSQL = strSQL & "RedFlag,"
        strSQL = strSQL & "ReallnvID,"
        strSQL = strSQL & "ReallnvCode,"
        strSQL = strSQL & "InvoiceIssuedPsnName,"
        strSQL = strSQL & "InvoiceCheckedPsnName,"
        strSQL = strSQL & "InvoiceCashPsnName,"
        strSQL = strSQL & "ServicePdfUrl,"
        strSQL = strSQL & "OldAccountCode,"
        strSQL = strSQL & "OldAccountCodeName,"
        strSQL = strSQL & "ServiceRedCode,"
        strSQL = strSQL & "ServiceAmount,"
        strSQL = strSQL & "AccountCodeName,"
        strSQL = strSQL & "ServiceTransFlag,"
        strSQL = strSQL & "SaveJosn,"
        strSQL = strSQL & "USDTaxCode,"
        strSQL = strSQL & "USDEMail3,"
        strSQL = strSQL & "USDBankCode,"
        ' Last column, so no trailing comma. A new column goes into both lists at the same
        ' position.
        strSQL = strSQL & "USDBankName"
        ' Closes the column list and opens the value list in one fragment.
        strSQL = strSQL & ") Values("

        ' Values in exactly the order of the column names above, with the same quoting and date
        ' format as GetUpdateSQL.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderQuantityID & ","
        strSQL = strSQL & lOrderPortID & ","
        strSQL = strSQL & lOrderSeaID & ","
        strSQL = strSQL & lOrderVslvoyageID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAccountCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTitleObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strSQL = strSQL & cTotalFeeAmount & ","
        strSQL = strSQL & lAccountType & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & lCreditDebitType & ","
        strSQL = strSQL & lAccBillPayType & ","
        strSQL = strSQL & lAccountPayType & ","
        strSQL = strSQL & lStatusInvoiceType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceNote) & "',"
        ' Date values use the same quoted yyyy-MM-dd HH:mm:ss form as the update.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & lPrintFlag & ","
        strSQL = strSQL & "'" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHBLCode) & "',"
        strSQL = strSQL & lCheckFlag & ","
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & lReceiveFlag & ","
        strSQL = strSQL & "'" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReceivePersonNo) & "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & cOverFeeAmount & ","
        strSQL = strSQL & lInvoiceType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCancelNote) & "',"
        strSQL = strSQL & lTransFlag & ","
        strSQL = strSQL & "'" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & cUSDExchangeRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSQL = strSQL & cQtyCount & ","
        strSQL = strSQL & cWTCount & ","
        strSQL = strSQL & cVolCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strSQL = strSQL & cTotalTaxAmount & ","
        strSQL = strSQL & cTaxRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVATNote) & "',"
        strSQL = strSQL & lItemAccType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLTPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLTDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtInvoiceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoSales) & "',"
        strSQL = strSQL & "'" & Format(dtVoyageDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strJOBNO) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceName) & "',"
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & lUnitNum & ","
        strSQL = strSQL & cTaxAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverObject) & "',"
        strSQL = strSQL & lApplyFlag & ","
        strSQL = strSQL & "'" & Format(dtApplyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strApplyPersonNo) & "',"
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & Format(dtDeleteDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeletePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPDFURL) & "',"
        strSQL = strSQL & lOldInvoID & ","
        strSQL = strSQL & lSendType & ","
        strSQL = strSQL & lInnerType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTaxCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTaxAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRMBBankCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRMBBankName) & "',"
        strSQL = strSQL & lBankType & ","
        strSQL = strSQL & lBRIVEVIOType & ","
        strSQL = strSQL & lRefFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRefNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strChkNoteFlowCode) & "',"
        strSQL = strSQL & lInvoModeFlag & ","
        strSQL = strSQL & lFirstSHFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFirstSHPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtFirstSHTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lSecondSHFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSecondSHPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtSecondSHTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strKPDepartmentNo) & "',"
        strSQL = strSQL & lISFMSFlag & ","
        strSQL = strSQL & lISTMSFlag & ","
        strSQL = strSQL & lISWMSFlag & ","
        strSQL = strSQL & lISCMSFlag & ","
        strSQL = strSQL & lISFTMSFlag & ","
        strSQL = strSQL & lISOtherFlag1 & ","
        strSQL = strSQL & lISOtherFlag2 & ","
        strSQL = strSQL & lInvoiceSpecies & ","
        strSQL = strSQL & lInteriorInvoiceType & ","
        strSQL = strSQL & "'" & Format(dtRedDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lCumulativesum & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRedPersonNo) & "',"
        strSQL = strSQL & lRedFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReallnvID) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReallnvCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceIssuedPsnName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCheckedPsnName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCashPsnName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strServicePdfUrl) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOldAccountCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOldAccountCodeName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strServiceRedCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strServiceAmount) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAccountCodeName) & "',"
        strSQL = strSQL & lServiceTransFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaveJosn) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUSDTaxCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUSDEMail3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUSDBankCode) & "',"
        ' Last value, so no trailing comma. Keep it aligned with USDBankName in the column list.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUSDBankName) & "'"
        strSQL = strSQL & ")"

        ' Returned, not executed. SaveToDB passes it to DB_GetInsertID, which supplies the new
        ' key.
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its "empty" value and puts the object in NewState. Link IDs become -1,
    ''' other integers 0, strings "", Decimal amounts 0 and dates 1900-01-01. The bCopy argument
    ''' does not change what is reset.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' NewState makes the next SaveToDB an insert, however the object was used before.
        lObjStatus = SysObjStatusConstants.NewState

        ' -1 is the "no row" key. LoadFromDB() and Delete() with no argument refuse it, and
        ' CopyFromDB turns a copy into an unsaved row by setting it.
        lInvoiceID = -1
        ' The six link IDs share -1 with the cleared key, so a cleared object saved as it stands
        ' writes -1 into each of them.
        lOrderBillID = -1
        lHBillID = -1
        lOrderQuantityID = -1
        lOrderPortID = -1
        lOrderSeaID = -1
        lOrderVslvoyageID = -1
        ' Strings clear to an empty string, not to Nothing.
        strAccountCode = ""
        strInvoiceCode = ""
        strCallCode = ""
        strCheckCode = ""
        strSubAccountCode = ""
        strAccountObjectNo = ""
        strTitleObjectNo = ""
        strObjectName = ""
        ' Nothing assigned to a Decimal gives 0, so a cleared amount is written to SQL as 0.
        cTotalFeeAmount = Nothing
        ' Type and flag Integers clear to 0.
        lAccountType = 0
        lCurrencyType = 0
        lCreditDebitType = 0
        lAccBillPayType = 0
        lAccountPayType = 0
        lStatusInvoiceType = 0
        strInvoiceNote = ""
        ' This string converts to midnight on 1 January 1900 and stands for "no date". The SQL
        ' builders write it as '1900-01-01 00:00:00', not as NULL.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lPrintFlag = 0
        dtPrintDate = "1900-01-01"
        strPrintPersonNo = ""
        strClassNo = ""
        strDepartmentNo = ""
        strInvoHBLCode = ""
        lCheckFlag = 0
        dtCheckDate = "1900-01-01"
        strCheckPersonNo = ""
        lReceiveFlag = 0
        dtReceiveDate = "1900-01-01"
        strReceivePersonNo = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        cOverFeeAmount = Nothing
        lInvoiceType = 0
        strCancelNote = ""
        lTransFlag = 0
        dtTransDate = "1900-01-01"
        strCustomerCode = ""
        strSalesNo = ""
        cUSDExchangeRate = Nothing
        strDRCode = ""
        strBLCode = ""
        strVessleName = ""
        strVoyage = ""
        dtShippingDate = "1900-01-01"
        strConNote = ""
        strCargoNameC = ""
        strLoadingPortName = ""
        strDeliveryPortName = ""
        cQtyCount = Nothing
        cWTCount = Nothing
        cVolCount = Nothing
        strPackage = ""
        strPrintFeeName = ""
        cTotalTaxAmount = Nothing
        cTaxRate = Nothing
        strSectionNo = ""
        strVATNote = ""
        lItemAccType = 0
        strLTPersonNo = ""
        dtLTDate = "1900-01-01"
        dtInvoiceDate = "1900-01-01"
        strInvoSales = ""
        dtVoyageDate = "1900-01-01"
        strJOBNO = ""
        strInvoiceName = ""
        cUnitPrice = Nothing
        lUnitNum = 0
        cTaxAmount = Nothing
        strOverObject = ""
        lApplyFlag = 0
        dtApplyDate = "1900-01-01"
        strApplyPersonNo = ""
        lDeleteFlag = 0
        dtDeleteDate = "1900-01-01"
        strDeletePersonNo = ""
        strTransPersonNo = ""
        strPDFURL = ""
        ' OldInvoID uses -1 for "none", like the link IDs above, not 0.
        lOldInvoID = -1
        lSendType = 0
        lInnerType = 0
        strTaxCode = ""
        strTaxAddress = ""
        strRMBBankCode = ""
        strRMBBankName = ""
        lBankType = 0
        lBRIVEVIOType = 0
        lRefFlag = 0
        strRefNote = ""
        strChkNoteFlowCode = ""
        lInvoModeFlag = 0
        lFirstSHFlag = 0
        strFirstSHPersonNo = ""
        dtFirstSHTime = "1900-01-01"
        lSecondSHFlag = 0
        strSecondSHPersonNo = ""
        dtSecondSHTime = "1900-01-01"
        strKPDepartmentNo = ""

        lISFMSFlag = 0
        lISTMSFlag = 0
        lISWMSFlag = 0
        lISCMSFlag = 0
        lISFTMSFlag = 0
        lISOtherFlag1 = 0
        lISOtherFlag2 = 0
        lInvoiceSpecies = 0
        lInteriorInvoiceType = 0
        dtRedDate = "1900-01-01"
        lCumulativesum = 0
        strRedPersonNo = ""
        lRedFlag = 0
        strReallnvID = ""
        strReallnvCode = ""
        strInvoiceIssuedPsnName = ""
        strInvoiceCheckedPsnName = ""
        strInvoiceCashPsnName = ""
        strServicePdfUrl = ""
        strOldAccountCode = ""
        strOldAccountCodeName = ""
        strServiceRedCode = ""
        strServiceAmount = ""
        strAccountCodeName = ""
        lServiceTransFlag = 0
        strSaveJosn = ""
        strUSDTaxCode = ""
        strUSDEMail3 = ""
        strUSDBankCode = ""
        ' The last reset. Every field here is assigned directly, so ClearData never goes through
        ' the setters or ChangeObjStatus, and the status set at the top stays NewState.
        strUSDBankName = ""
    End Sub

    ''' <summary>
    ''' Used by the constructor, so a new object is in the same state as one cleared after a failed
    ''' load or a delete.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by every setter after a real change. Only GhostState moves, to DirtyState. NewState
    ''' stays so the row is still inserted, DirtyState is already pending, and BranchState is left
    ''' alone so SaveToDB keeps refusing it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' A value outside the four listed cases matches no branch and is also left as it is.
        Select Case lObjStatus
            Case SysObjStatusConstants.NewState
            Case SysObjStatusConstants.DirtyState
            ' Example: LoadFromDB(42) sets GhostState. The first setter that changes a value moves
            ' the object to DirtyState, and later changes keep it there until SaveToDB succeeds.
            Case SysObjStatusConstants.GhostState
                lObjStatus = SysObjStatusConstants.DirtyState
            Case SysObjStatusConstants.BranchState
        End Select
    End Sub
End Class
