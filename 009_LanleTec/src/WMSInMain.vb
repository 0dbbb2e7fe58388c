' Maps one row of table WMSInMain onto an object, with a private field and a property per column,
' and moves that row to and from the database through SQL text built here and run by G_objService.
' The data setters feed ChangeObjStatus, and the resulting lObjStatus decides whether SaveToDB
' sends GetInsertSQL, sends GetUpdateSQL or does nothing. LoadFromDB and Delete read a row through
' LoadDataFromDB, which fills the fields directly and leaves the ID and status to its callers.
' CopyFromDB builds on LoadFromDB and then forces an insert. ClearData holds the defaults of an
' unsaved record, and SetService replaces G_objService only with a service that reports a
' connection.
Imports CalvoBex

''' <summary>
''' The header record of one goods receipt in table WMSInMain, with one field per column. It
''' keeps track of whether it must be inserted, updated or left alone through lObjStatus.
''' </summary>
Public Class WMSInMain
    Inherits SysBaseCargo

    ''' <summary>
    ''' SaveToDB acts on this value. UnSync inserts a new row, Synced updates the row keyed by
    ''' lInMainID, New means nothing is pending so saving does nothing, and any other value
    ''' fails. Going by the code, New is the state after a successful save, and Synced is the
    ''' state after a load or after an edit.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Holds the text of the most recent failure from SaveToDB or Delete. It starts as Nothing and
    ''' LoadDataFromDB never writes it. Neither ClearData nor a later success clears it, so an old
    ''' message can outlive the failure that set it.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Key of the row this object maps to. It is -1 while the record is not stored and becomes the
    ''' key returned by DB_GetInsertID after an insert. GetUpdateSQL uses it as the WHERE value, and
    ''' LoadFromDB, CopyFromDB and Delete use it as their default key.
    ''' </summary>
    Private lInMainID As Integer
    ''' <summary>
    ''' An Integer column like the other l fields, but ClearData resets it to -1 rather than 0, so a
    ''' record saved before it is set stores -1.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    ''' <summary>
    ''' Integer data fields, those prefixed l apart from lInMainID and lObjStatus, are read through
    ''' SB_MyVal and CInt and written into the SQL as unquoted numbers.
    ''' </summary>
    Private lInMainType As Integer
    ''' <summary>
    ''' Text fields, prefixed str, are read through SB_MyTrim and CStr, reset to an empty string by
    ''' ClearData, and written inside single quotes after SB_FormatSQLString.
    ''' </summary>
    Private strInMainCode As String
    ''' <summary>
    ''' Date fields, prefixed dt, are read through DB_MyDate, reset to 1900-01-01 by ClearData, and
    ''' written as quoted text in the form yyyy-MM-dd HH:mm:ss, which keeps whole seconds only.
    ''' </summary>
    Private dtInMainDate As DateTime
    ''' <summary>
    ''' Held as free text beside dtInMainDate, which carries its own time of day in the SQL text.
    ''' Nothing here derives one from the other or keeps them in step.
    ''' </summary>
    Private strInMainTime As String
    ''' <summary>
    ''' Decimal fields, prefixed c, are read through SB_MyVal and CDec, reset to 0D by ClearData,
    ''' and written into the SQL unquoted.
    ''' </summary>
    Private cInMainQty As Decimal
    ''' <summary>
    ''' A column of the record, stored like any other Integer. It is unrelated to lObjStatus, which
    ''' only steers SaveToDB and is never written to the table.
    ''' </summary>
    Private lInMainStatus As Integer
    Private strInMainNote As String
    Private dtMakingDate As DateTime
    Private strMakingPersonNo As String
    Private strInPersonNo As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' The commit flag, date and person are three separate columns. Setting one of them leaves the
    ''' other two as they are.
    ''' </summary>
    Private lCommitFlag As Integer
    Private dtCommitDate As DateTime
    Private strCommitPersonNo As String
    ''' <summary>
    ''' As with the commit group, the confirm flag, date and person are set one by one, and none of
    ''' them fills in another.
    ''' </summary>
    Private lConfirmFlag As Integer
    Private dtConfirmDate As DateTime
    Private strConfirmPersonNo As String
    ''' <summary>
    ''' Weight, volume and package count are stored as set or loaded. No code here computes them.
    ''' </summary>
    Private cInMainWT As Decimal
    Private cInMainVol As Decimal
    Private strInMainFlowNo As String
    Private strWareHouseNo As String
    Private strOBLCode As String
    Private strVenderNo As String
    Private strInCustomerNo As String
    ''' <summary>
    ''' Decimal like cInMainQty, whereas lInMainPalletCount, lDamageQty and lTotalQty are Integer
    ''' and lose any fraction through CInt when loaded.
    ''' </summary>
    Private cInMainPkgQty As Decimal
    Private strInContractCode As String
    Private strVenderContactor As String
    Private strVenderTel As String
    Private strVenderFax As String
    Private strVenderEmail As String
    Private strCustomerContactor As String
    Private strCustomerTel As String
    Private strCustomerFax As String
    Private strCustomerEmail As String
    Private lInMainCarType As Integer
    Private strInMainCarNum As String
    ''' <summary>
    ''' Stored as set. Nothing here compares it with cInMainQty or keeps it within that amount.
    ''' </summary>
    Private cInMainOutQty As Decimal
    Private strInMainDriverName As String
    Private strInMainDriverTel As String
    Private strInMainOrder As String
    Private strInMainPOCode As String
    Private lInMainPalletCount As Integer
    Private strBuyAgentNo As String
    Private strBuyAgentContactor As String
    Private strBuyAgentTel As String
    Private strBuyAgentFax As String
    Private strBuyAgentEmail As String
    ''' <summary>
    ''' The name fields sit beside the matching number and contact fields but are stored on their
    ''' own. Changing strVenderNo or strBuyAgentNo does not refresh any name.
    ''' </summary>
    Private strVenderName As String
    Private strVenderContactorName As String
    Private strBuyAgentName As String
    Private strBuyAgentContactorName As String
    Private strTruckCompanyName As String
    ''' <summary>
    ''' Separate from strInCustomerNo and strCustomerName. The three customer fields are saved
    ''' independently, with no lookup between them.
    ''' </summary>
    Private strCustomerCode As String
    Private strTransportCode As String
    Private strInBarCode As String
    Private strInvoiceCode As String
    Private dtStatusDate As DateTime
    Private strStatusPersonNo As String
    Private lWMSInnerType As Integer
    ''' <summary>
    ''' Kept apart from cInMainWT. Each weight is saved as set, and neither is derived from the
    ''' other.
    ''' </summary>
    Private cInMainFeeWT As Decimal
    Private strInFeeGrpNo As String
    Private dtFeeStartDate As DateTime
    Private lInFeePayType As Integer
    Private strInCostGrpNo As String
    Private dtOrderInDate As DateTime
    Private strCustomerName As String
    Private strPackageNo As String
    Private strPackageNote As String
    Private lDamageQty As Integer
    Private strDamageNote As String
    Private strMark As String
    Private strStockCode As String
    Private strLatestPersonNo As String
    Private dtLatestDate As DateTime
    Private strSizeCode As String
    Private lAirSeaType As Integer
    Private lImExType As Integer
    ''' <summary>
    ''' The spelling FCLLCLFalg is also the column name in both SQL builders and in LoadDataFromDB.
    ''' The text in those strings must stay as it is even if the field or property is renamed.
    ''' </summary>
    Private lFCLLCLFalg As Integer
    ''' <summary>
    ''' An Integer, unlike cTotalWt and cTotalVol beside it, so CInt rounds a fractional value in
    ''' the column when it is loaded.
    ''' </summary>
    Private lTotalQty As Integer
    Private cTotalWt As Decimal
    Private cTotalVol As Decimal
    ''' <summary>
    ''' Separate from dtMakingDate. The class keeps both dates and sets neither of them
    ''' automatically.
    ''' </summary>
    Private dtMakingPersonDate As DateTime
    Private lInOutFlag As Integer
    Private dtManifestDate As DateTime
    Private dtATADate As DateTime
    ''' <summary>
    ''' Last of the 88 column fields that start at lOrderBillID. Each of them appears once in
    ''' LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData.
    ''' </summary>
    Private dtSuckerDate As DateTime

    ''' <summary>
    ''' A new object starts cleared, with ID -1 and status UnSync, so its first save is an
    ''' insert.
    ''' </summary>
    Public Sub New()
        ' A new object and a cleared one start from the same values. The constructor leaves
        ' G_objService as it is; in this class only SetService assigns it.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Every database method here calls G_objService, which this assigns. The service is
    ''' accepted only if it reports a connection. Otherwise this returns False and leaves the
    ''' current G_objService in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The connection is tested only here. Later calls through G_objService do not test it
        ' again.
        If (objSvc.DB_IsConnect()) Then
            G_objService = objSvc
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' The setter writes the status directly and skips the rules in ChangeObjStatus. Setting
    ''' UnSync makes the next save insert; setting Synced makes it update the row for lInMainID.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                ' Setting New here drops a pending update without writing anything, because the
                ' next SaveToDB takes its do-nothing branch.
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Returns Nothing before the first failure, because strErrorMsg has no initial value
            ' and ClearData does not assign it.
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one never marks the object changed. It only changes which
    ''' row a later UPDATE, Delete or LoadFromDB addresses.
    ''' </summary>
    Public Property InMainID() As Integer
        Get
            Return lInMainID
        End Get
        Set(ByVal Value As Integer)
            ' Example: a new object given InMainID 40 is still UnSync. SaveToDB therefore inserts
            ' a new row and replaces 40 with the key that DB_GetInsertID returns.
            lInMainID = Value
        End Set
    End Property

    ''' <summary>
    ''' All data setters follow this pattern. Assigning the current value returns early, so the
    ''' status is not changed. Any other value calls ChangeObjStatus. For String properties VB's
    ''' "=" treats Nothing and "" as equal, so replacing one with the other does not mark the
    ''' object changed.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' The early return means that writing back an unchanged value, such as copying every
            ' property of a loaded record into itself, does not move New to Synced.
            If (lOrderBillID = Value) Then Return
            lOrderBillID = Value
            ' The field is written before this call, but ChangeObjStatus reads only lObjStatus, so
            ' the order of these two lines does not change the result.
            ChangeObjStatus()
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            ' As with OrderBillID, ClearData puts -1 here. It is one of the two data columns whose
            ' unset value is negative rather than 0.
            If (lHBillID = Value) Then Return
            lHBillID = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainType() As Integer
        Get
            Return lInMainType
        End Get
        Set(ByVal Value As Integer)
            ' Any Integer is accepted. No range or code list is checked here, and the value is
            ' written unquoted.
            If (lInMainType = Value) Then Return
            lInMainType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainCode() As String
        Get
            Return strInMainCode
        End Get
        Set(ByVal Value As String)
            ' A value set here is saved through SB_FormatSQLString and comes back on load through
            ' SB_MyTrim. A later LoadFromDB returns whatever those two produce, not necessarily
            ' the exact text set.
            If (strInMainCode = Value) Then Return
            strInMainCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainDate() As DateTime
        Get
            Return dtInMainDate
        End Get
        Set(ByVal Value As DateTime)
            ' DateTime "=" compares full precision, so two values that differ only below one
            ' second count as a change. The SQL format drops fractions of a second, so the saved
            ' text would be the same.
            If (dtInMainDate = Value) Then Return
            dtInMainDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainTime() As String
        Get
            Return strInMainTime
        End Get
        Set(ByVal Value As String)
            ' Not checked against any time format. Apart from SB_FormatSQLString, the text is
            ' saved exactly as the caller gives it.
            If (strInMainTime = Value) Then Return
            strInMainTime = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainQty() As Decimal
        Get
            Return cInMainQty
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality ignores trailing zeros, so 5D and 5.00D compare equal. Setting
            ' 5.00D over 5D returns early, keeps 5D and leaves the status alone.
            If (cInMainQty = Value) Then Return
            cInMainQty = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainStatus() As Integer
        Get
            Return lInMainStatus
        End Get
        Set(ByVal Value As Integer)
            ' Changing this column marks the object for saving like any other field. It affects
            ' lObjStatus only through that.
            If (lInMainStatus = Value) Then Return
            lInMainStatus = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainNote() As String
        Get
            Return strInMainNote
        End Get
        Set(ByVal Value As String)
            ' No length limit is applied here. Any limit on the column is enforced only when the
            ' database runs the statement.
            If (strInMainNote = Value) Then Return
            strInMainNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            ' After ClearData this holds 1900-01-01, and a record inserted without setting it
            ' stores that date.
            If (dtMakingDate = Value) Then Return
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            ' Not filled in automatically on insert or update. Only what the caller sets is saved.
            If (strMakingPersonNo = Value) Then Return
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InPersonNo() As String
        Get
            Return strInPersonNo
        End Get
        Set(ByVal Value As String)
            ' Stored as text like the other person numbers. No lookup here checks the value
            ' against anything.
            If (strInPersonNo = Value) Then Return
            strInPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If (strDepartmentNo = Value) Then Return
            strDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CommitFlag() As Integer
        Get
            Return lCommitFlag
        End Get
        Set(ByVal Value As Integer)
            ' Any Integer is stored. Nothing here limits it to 0 and 1, and nothing sets
            ' CommitDate or CommitPersonNo when it changes.
            If (lCommitFlag = Value) Then Return
            lCommitFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CommitDate() As DateTime
        Get
            Return dtCommitDate
        End Get
        Set(ByVal Value As DateTime)
            ' Stays 1900-01-01 after ClearData until the caller sets it, and both SQL builders
            ' write that default.
            If (dtCommitDate = Value) Then Return
            dtCommitDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CommitPersonNo() As String
        Get
            Return strCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If (strCommitPersonNo = Value) Then Return
            strCommitPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            ' As with CommitFlag, any Integer is accepted, and the confirm date and person are
            ' left for the caller to set.
            If (lConfirmFlag = Value) Then Return
            lConfirmFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ConfirmDate() As DateTime
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtConfirmDate = Value) Then Return
            dtConfirmDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If (strConfirmPersonNo = Value) Then Return
            strConfirmPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainWT() As Decimal
        Get
            Return cInMainWT
        End Get
        Set(ByVal Value As Decimal)
            ' Written through CStr in GetUpdateSQL and through implicit conversion in
            ' GetInsertSQL. VB converts a Decimal to the same text either way.
            If (cInMainWT = Value) Then Return
            cInMainWT = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainVol() As Decimal
        Get
            Return cInMainVol
        End Get
        Set(ByVal Value As Decimal)
            If (cInMainVol = Value) Then Return
            cInMainVol = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainFlowNo() As String
        Get
            Return strInMainFlowNo
        End Get
        Set(ByVal Value As String)
            If (strInMainFlowNo = Value) Then Return
            strInMainFlowNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            ' Saved as given. The class does not check it against any list of warehouses.
            If (strWareHouseNo = Value) Then Return
            strWareHouseNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property OBLCode() As String
        Get
            Return strOBLCode
        End Get
        Set(ByVal Value As String)
            If (strOBLCode = Value) Then Return
            strOBLCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VenderNo() As String
        Get
            Return strVenderNo
        End Get
        Set(ByVal Value As String)
            ' Changing the vender number does not refresh VenderName, VenderContactor or the
            ' vender phone, fax and email fields. Each keeps its own value until it is set.
            If (strVenderNo = Value) Then Return
            strVenderNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InCustomerNo() As String
        Get
            Return strInCustomerNo
        End Get
        Set(ByVal Value As String)
            If (strInCustomerNo = Value) Then Return
            strInCustomerNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainPkgQty() As Decimal
        Get
            Return cInMainPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If (cInMainPkgQty = Value) Then Return
            cInMainPkgQty = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InContractCode() As String
        Get
            Return strInContractCode
        End Get
        Set(ByVal Value As String)
            If (strInContractCode = Value) Then Return
            strInContractCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VenderContactor() As String
        Get
            Return strVenderContactor
        End Get
        Set(ByVal Value As String)
            If (strVenderContactor = Value) Then Return
            strVenderContactor = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VenderTel() As String
        Get
            Return strVenderTel
        End Get
        Set(ByVal Value As String)
            If (strVenderTel = Value) Then Return
            strVenderTel = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VenderFax() As String
        Get
            Return strVenderFax
        End Get
        Set(ByVal Value As String)
            If (strVenderFax = Value) Then Return
            strVenderFax = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VenderEmail() As String
        Get
            Return strVenderEmail
        End Get
        Set(ByVal Value As String)
            If (strVenderEmail = Value) Then Return
            strVenderEmail = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerContactor() As String
        Get
            Return strCustomerContactor
        End Get
        Set(ByVal Value As String)
            If (strCustomerContactor = Value) Then Return
            strCustomerContactor = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerTel() As String
        Get
            Return strCustomerTel
        End Get
        Set(ByVal Value As String)
            If (strCustomerTel = Value) Then Return
            strCustomerTel = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerFax() As String
        Get
            Return strCustomerFax
        End Get
        Set(ByVal Value As String)
            If (strCustomerFax = Value) Then Return
            strCustomerFax = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerEmail() As String
        Get
            Return strCustomerEmail
        End Get
        Set(ByVal Value As String)
            If (strCustomerEmail = Value) Then Return
            strCustomerEmail = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainCarType() As Integer
        Get
            Return lInMainCarType
        End Get
        Set(ByVal Value As Integer)
            If (lInMainCarType = Value) Then Return
            lInMainCarType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainCarNum() As String
        Get
            Return strInMainCarNum
        End Get
        Set(ByVal Value As String)
            If (strInMainCarNum = Value) Then Return
            strInMainCarNum = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainOutQty() As Decimal
        Get
            Return cInMainOutQty
        End Get
        Set(ByVal Value As Decimal)
            ' Accepted and saved whatever its relation to InMainQty. No comparison between the two
            ' quantities is made here.
            If (cInMainOutQty = Value) Then Return
            cInMainOutQty = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainDriverName() As String
        Get
            Return strInMainDriverName
        End Get
        Set(ByVal Value As String)
            If (strInMainDriverName = Value) Then Return
            strInMainDriverName = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainDriverTel() As String
        Get
            Return strInMainDriverTel
        End Get
        Set(ByVal Value As String)
            If (strInMainDriverTel = Value) Then Return
            strInMainDriverTel = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainOrder() As String
        Get
            Return strInMainOrder
        End Get
        Set(ByVal Value As String)
            If (strInMainOrder = Value) Then Return
            strInMainOrder = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainPOCode() As String
        Get
            Return strInMainPOCode
        End Get
        Set(ByVal Value As String)
            If (strInMainPOCode = Value) Then Return
            strInMainPOCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainPalletCount() As Integer
        Get
            Return lInMainPalletCount
        End Get
        Set(ByVal Value As Integer)
            ' An Integer, so only whole counts are held, and CInt rounds a fractional column value
            ' on load.
            If (lInMainPalletCount = Value) Then Return
            lInMainPalletCount = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BuyAgentNo() As String
        Get
            Return strBuyAgentNo
        End Get
        Set(ByVal Value As String)
            ' As with VenderNo, this number is stored separately from BuyAgentName and the agent
            ' contact fields, and changing it refreshes none of them.
            If (strBuyAgentNo = Value) Then Return
            strBuyAgentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BuyAgentContactor() As String
        Get
            Return strBuyAgentContactor
        End Get
        Set(ByVal Value As String)
            If (strBuyAgentContactor = Value) Then Return
            strBuyAgentContactor = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BuyAgentTel() As String
        Get
            Return strBuyAgentTel
        End Get
        Set(ByVal Value As String)
            If (strBuyAgentTel = Value) Then Return
            strBuyAgentTel = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BuyAgentFax() As String
        Get
            Return strBuyAgentFax
        End Get
        Set(ByVal Value As String)
            If (strBuyAgentFax = Value) Then Return
            strBuyAgentFax = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BuyAgentEmail() As String
        Get
            Return strBuyAgentEmail
        End Get
        Set(ByVal Value As String)
            If (strBuyAgentEmail = Value) Then Return
            strBuyAgentEmail = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VenderName() As String
        Get
            Return strVenderName
        End Get
        Set(ByVal Value As String)
            If (strVenderName = Value) Then Return
            strVenderName = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VenderContactorName() As String
        Get
            Return strVenderContactorName
        End Get
        Set(ByVal Value As String)
            If (strVenderContactorName = Value) Then Return
            strVenderContactorName = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BuyAgentName() As String
        Get
            Return strBuyAgentName
        End Get
        Set(ByVal Value As String)
            If (strBuyAgentName = Value) Then Return
            strBuyAgentName = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BuyAgentContactorName() As String
        Get
            Return strBuyAgentContactorName
        End Get
        Set(ByVal Value As String)
            If (strBuyAgentContactorName = Value) Then Return
            strBuyAgentContactorName = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckCompanyName() As String
        Get
            Return strTruckCompanyName
        End Get
        Set(ByVal Value As String)
            If (strTruckCompanyName = Value) Then Return
            strTruckCompanyName = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerCode() As String
        Get
            Return strCustomerCode
        End Get
        Set(ByVal Value As String)
            If (strCustomerCode = Value) Then Return
            strCustomerCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property TransportCode() As String
        Get
            Return strTransportCode
        End Get
        Set(ByVal Value As String)
            If (strTransportCode = Value) Then Return
            strTransportCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InBarCode() As String
        Get
            Return strInBarCode
        End Get
        Set(ByVal Value As String)
            If (strInBarCode = Value) Then Return
            strInBarCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InvoiceCode() As String
        Get
            Return strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If (strInvoiceCode = Value) Then Return
            strInvoiceCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property StatusDate() As DateTime
        Get
            Return dtStatusDate
        End Get
        Set(ByVal Value As DateTime)
            ' Neither StatusDate nor StatusPersonNo changes automatically when InMainStatus
            ' changes. A caller who wants them updated sets them explicitly.
            If (dtStatusDate = Value) Then Return
            dtStatusDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property StatusPersonNo() As String
        Get
            Return strStatusPersonNo
        End Get
        Set(ByVal Value As String)
            If (strStatusPersonNo = Value) Then Return
            strStatusPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WMSInnerType() As Integer
        Get
            Return lWMSInnerType
        End Get
        Set(ByVal Value As Integer)
            If (lWMSInnerType = Value) Then Return
            lWMSInnerType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InMainFeeWT() As Decimal
        Get
            Return cInMainFeeWT
        End Get
        Set(ByVal Value As Decimal)
            ' Kept apart from InMainWT. The fee weight is saved as set and is not computed here.
            If (cInMainFeeWT = Value) Then Return
            cInMainFeeWT = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InFeeGrpNo() As String
        Get
            Return strInFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If (strInFeeGrpNo = Value) Then Return
            strInFeeGrpNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property FeeStartDate() As DateTime
        Get
            Return dtFeeStartDate
        End Get
        Set(ByVal Value As DateTime)
            ' Nothing here orders it against InMainDate or OrderInDate. Any DateTime is accepted.
            If (dtFeeStartDate = Value) Then Return
            dtFeeStartDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InFeePayType() As Integer
        Get
            Return lInFeePayType
        End Get
        Set(ByVal Value As Integer)
            If (lInFeePayType = Value) Then Return
            lInFeePayType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InCostGrpNo() As String
        Get
            Return strInCostGrpNo
        End Get
        Set(ByVal Value As String)
            If (strInCostGrpNo = Value) Then Return
            strInCostGrpNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property OrderInDate() As DateTime
        Get
            Return dtOrderInDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtOrderInDate = Value) Then Return
            dtOrderInDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal Value As String)
            If (strCustomerName = Value) Then Return
            strCustomerName = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            Return strPackageNo
        End Get
        Set(ByVal Value As String)
            If (strPackageNo = Value) Then Return
            strPackageNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property PackageNote() As String
        Get
            Return strPackageNote
        End Get
        Set(ByVal Value As String)
            If (strPackageNote = Value) Then Return
            strPackageNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DamageQty() As Integer
        Get
            Return lDamageQty
        End Get
        Set(ByVal Value As Integer)
            ' Negative values are accepted and saved as given. No check ties the count to
            ' InMainQty or to DamageNote.
            If (lDamageQty = Value) Then Return
            lDamageQty = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DamageNote() As String
        Get
            Return strDamageNote
        End Get
        Set(ByVal Value As String)
            If (strDamageNote = Value) Then Return
            strDamageNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property Mark() As String
        Get
            Return strMark
        End Get
        Set(ByVal Value As String)
            If (strMark = Value) Then Return
            strMark = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property StockCode() As String
        Get
            Return strStockCode
        End Get
        Set(ByVal Value As String)
            If (strStockCode = Value) Then Return
            strStockCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            ' Not stamped by SaveToDB. LatestPersonNo and LatestDate change only when the caller
            ' sets them.
            If (strLatestPersonNo = Value) Then Return
            strLatestPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LatestDate() As DateTime
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtLatestDate = Value) Then Return
            dtLatestDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property SizeCode() As String
        Get
            Return strSizeCode
        End Get
        Set(ByVal Value As String)
            If (strSizeCode = Value) Then Return
            strSizeCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            ' An Integer code saved as set. This class has no list of allowed values for it.
            If (lAirSeaType = Value) Then Return
            lAirSeaType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal Value As Integer)
            If (lImExType = Value) Then Return
            lImExType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property FCLLCLFalg() As Integer
        Get
            Return lFCLLCLFalg
        End Get
        Set(ByVal Value As Integer)
            If (lFCLLCLFalg = Value) Then Return
            lFCLLCLFalg = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property TotalQty() As Integer
        Get
            Return lTotalQty
        End Get
        Set(ByVal Value As Integer)
            ' Not computed from InMainQty or any other field. TotalQty, TotalWt and TotalVol each
            ' hold what was set or loaded.
            If (lTotalQty = Value) Then Return
            lTotalQty = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property TotalWt() As Decimal
        Get
            Return cTotalWt
        End Get
        Set(ByVal Value As Decimal)
            If (cTotalWt = Value) Then Return
            cTotalWt = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property TotalVol() As Decimal
        Get
            Return cTotalVol
        End Get
        Set(ByVal Value As Decimal)
            If (cTotalVol = Value) Then Return
            cTotalVol = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonDate() As DateTime
        Get
            Return dtMakingPersonDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtMakingPersonDate = Value) Then Return
            dtMakingPersonDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property InOutFlag() As Integer
        Get
            Return lInOutFlag
        End Get
        Set(ByVal Value As Integer)
            If (lInOutFlag = Value) Then Return
            lInOutFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ManifestDate() As DateTime
        Get
            Return dtManifestDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtManifestDate = Value) Then Return
            dtManifestDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ATADate() As DateTime
        Get
            Return dtATADate
        End Get
        Set(ByVal Value As DateTime)
            If (dtATADate = Value) Then Return
            dtATADate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property SuckerDate() As DateTime
        Get
            Return dtSuckerDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtSuckerDate = Value) Then Return
            dtSuckerDate = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Loads the row for lKey, or for the held lInMainID when lKey is omitted or negative. If
    ''' both are negative it returns False without touching the object. Zero is accepted as a
    ''' key.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Example: on a cleared object, LoadFromDB() takes lKey -1 from lInMainID -1. The next
        ' line returns False and the defaults stay in place.
        If (lKey < 0) Then lKey = lInMainID
        If lKey < 0 Then Return False
        ' If the read fails part way, the fields copied before the failure keep their new values
        ' only until ClearData below resets them.
        If (LoadDataFromDB(lKey)) Then
            ' Example: an object holding ID 3 calls LoadFromDB(7). On success the ID becomes 7; on
            ' failure ClearData sets it to -1, not back to 3.
            lInMainID = lKey
            ' A freshly loaded record is marked Synced, so SaveToDB sends a full UPDATE even
            ' if no property was changed.
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Synced
            Return True
        End If

        ' A missing row or a read error resets every field to the ClearData defaults and
        ' discards any unsaved edits.
        ClearData()
        ' A missing row and a read error both give False here. Only the read error leaves an entry
        ' through Sys_WriteDebug.
        Return False

    End Function

    ''' <summary>
    ''' Turns this object into an unsaved copy of the row for lKey, or of the held record, so
    ''' that the next SaveToDB inserts it as a new row. Returns False for a negative key or a
    ''' failed load; a failed load leaves the object cleared.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Example: with lInMainID 12 and no argument, lKey becomes 12, so the copy is of the
        ' record this object already maps to.
        If (lKey < 0) Then lKey = lInMainID
        If lKey < 0 Then Return False

        ' This is the shortcut for copying the record already held when it has no pending
        ' edits. The fields already match the row, so it is not read again; as on the reload path
        ' below, lInMainID drops to -1 and the status is flipped to force an insert.
        If (lKey = lInMainID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New) Then
            lInMainID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_UnSync
            ' No database read happens on this path, so it returns True even if row 12 no longer
            ' exists.
            Return True
        End If

        ' LoadFromDB sets the ID and status Synced, and both are overwritten next so that
        ' SaveToDB inserts a new row with the same field values. If the load fails, LoadFromDB
        ' has already cleared the object.
        If (LoadFromDB(lKey)) Then
            ' -1 means "not stored". The insert statement never writes InMainID, so the
            ' database assigns the new key.
            lInMainID = -1
            ' Example: a Synced object holding ID 12 with unsaved edits skips the shortcut.
            ' LoadFromDB(12) then replaces those edits with the stored row before the copy is
            ' marked for insertion.
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_UnSync
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Writes the in-memory record according to lObjStatus and returns False on failure.
    ''' strErrorMsg is only written on failure and is never cleared here, so ErrorMessage is
    ''' meaningful only right after a False return.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        Dim strSQL As String = String.Empty

        Try
            ' Only lObjStatus picks the statement, and lInMainID is not looked at here. An UnSync
            ' object that happens to hold a valid ID still inserts a new row.
            Select Case (lObjStatus)
                Case SysConst.SysObjStatusConstants.SysObjStatus_UnSync

                    ' Every service call in this class that runs SQL passes False as its second
                    ' argument.
                    strSQL = GetInsertSQL()
                    ' The returned key is stored even when it is zero or negative. In that
                    ' case the status stays UnSync, so calling SaveToDB again tries another
                    ' insert.
                    lInMainID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Example: if DB_GetInsertID returns 0, lInMainID becomes 0, the status stays
                    ' UnSync and the fixed message is stored. A later LoadFromDB() without a key
                    ' would then look up key 0, which it accepts.
                    If (lInMainID > 0) Then
                        ' New here means stored with no pending changes. The next property
                        ' change moves it to Synced through ChangeObjStatus.
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New
                        Return True
                    Else
                        ' The message is a fixed literal, not the database's own text. Only the
                        ' exceptions caught below pass their own message on.
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatus_Synced

                    ' The WHERE clause uses lInMainID. The InMainID setter can change that
                    ' value without marking the object changed, so the update goes to whatever
                    ' ID is held at this moment.
                    strSQL = GetUpdateSQL()
                    ' On False the status stays Synced, so the next SaveToDB sends the same full
                    ' UPDATE again.
                    If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                        ' Example: after LoadFromDB(5) the status is Synced, and a successful save
                        ' here sets New. A later change to TotalQty moves it back to Synced
                        ' through ChangeObjStatus.
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                ' Nothing is pending, so this returns True without touching the database.
                Case SysConst.SysObjStatusConstants.SysObjStatus_New
                    Return True
                ' This also covers Download, which ChangeObjStatus never leaves. An object in
                ' that state cannot be saved until ObjStatus is set to another value.
                Case Else
                    ' Like the two messages above, this is a fixed literal.
                    strErrorMsg = "当前对象状态错误!"
                    Return False

            End Select

        Catch ex As Exception
            ' Any exception, including one raised while building the SQL text, ends up here as
            ' the error message.
            strErrorMsg = ex.Message()
            ' lInMainID and lObjStatus are assigned only after the service calls return. An
            ' exception therefore leaves both as they were, and a retry repeats the same insert or
            ' update.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or the held record when lKey is omitted or negative.
    ''' The row must exist, because LoadDataFromDB is the existence check and it fails for a
    ''' missing row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String = String.Empty

        ' Example: Delete() on an object loaded with ID 8 deletes row 8, while Delete(3) deletes
        ' row 3 whatever ID is held.
        If (lKey < 0) Then lKey = lInMainID
        If (lKey < 0) Then
            ' Unlike in LoadFromDB and CopyFromDB, the negative-key case here also sets
            ' ErrorMessage.
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' On success this overwrites every field with the target row's values, but not
        ' lInMainID or the status. Deleting a key other than the held one therefore also
        ' replaces the data currently held. If the delete then fails, the object keeps those
        ' loaded values.
        If (LoadDataFromDB(lKey) = False) Then
            ' Any underlying cause went to the debug log inside LoadDataFromDB. This text is fixed
            ' and does not tell a missing row from a read error.
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The key is an Integer that is known here to be non-negative, so the statement text
        ' holds only digits after the equals sign.
        strSQL = "Delete From WMSInMain Where InMainID= " & CStr(lKey)

        Try

            If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then

                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_UnSync
                ' ClearData also sets the status to UnSync and the ID to -1. The object can
                ' then be filled and saved as a new record.
                ClearData()

                ' After a successful delete the object holds no data from either row, because
                ' ClearData resets everything, including when lKey differed from the held ID.
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If

        Catch ex As Exception
            ' An exception from DB_ExecUpdateSQL ends up here with its own message, and lInMainID
            ' and the status are left as they would be on the False branch above.
            strErrorMsg = ex.Message()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads only the first row returned and copies each column straight into the fields,
    ''' bypassing the property setters, so no status change happens here. The caller sets
    ''' lInMainID and lObjStatus. Returns False for a missing table, an empty result or any
    ''' exception.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim tabOneRec As DataTable

        ' CStr of an Integer yields only digits and an optional minus sign. The public callers
        ' reject negative keys before calling, so only non-negative keys arrive here.
        Dim strSQL As String = "Select * From WMSInMain Where InMainID= " & CStr(lKey)

        Try
            ' The whole row is selected with *, but only the columns named below are copied. Any
            ' other columns of the table are ignored.
            tabOneRec = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            ' A missing result table counts the same as a missing row.
            If (IsNothing(tabOneRec)) Then Return False
            ' An empty result returns before any field is written, so in this case the object's
            ' fields are untouched.
            If (tabOneRec.Rows.Count = 0) Then Return False

            ' Every column name read below must exist in the result. A missing column or a
            ' failed numeric conversion throws and is caught below. Fields assigned before
            ' that point keep their new values.
            lOrderBillID = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("OrderBillID")))
            ' Integer columns go through CInt after SB_MyVal. CInt rounds a fraction to the
            ' nearest integer with ties to even, so 2.5 becomes 2 and 3.5 becomes 4.
            lHBillID = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("HBillID")))
            lInMainType = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InMainType")))
            ' For text columns, SB_MyTrim's result goes through CStr before it is stored.
            strInMainCode = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InMainCode")))
            ' Date columns take DB_MyDate's result directly, with no further conversion.
            dtInMainDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("InMainDate"))
            strInMainTime = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InMainTime")))
            ' Decimal columns go through CDec after SB_MyVal. A value CDec cannot convert throws
            ' and ends the read in the Catch.
            cInMainQty = CDec(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InMainQty")))
            lInMainStatus = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InMainStatus")))
            strInMainNote = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InMainNote")))
            dtMakingDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("MakingDate"))
            strMakingPersonNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("MakingPersonNo")))
            strInPersonNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InPersonNo")))
            strDepartmentNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("DepartmentNo")))
            lCommitFlag = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("CommitFlag")))
            dtCommitDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("CommitDate"))
            strCommitPersonNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("CommitPersonNo")))
            lConfirmFlag = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("ConfirmFlag")))
            dtConfirmDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("ConfirmDate"))
            strConfirmPersonNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("ConfirmPersonNo")))
            cInMainWT = CDec(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InMainWT")))
            cInMainVol = CDec(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InMainVol")))
            strInMainFlowNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InMainFlowNo")))
            strWareHouseNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("WareHouseNo")))
            strOBLCode = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("OBLCode")))
            strVenderNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("VenderNo")))
            strInCustomerNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InCustomerNo")))
            cInMainPkgQty = CDec(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InMainPkgQty")))
            strInContractCode = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InContractCode")))
            strVenderContactor = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("VenderContactor")))
            strVenderTel = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("VenderTel")))
            strVenderFax = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("VenderFax")))
            strVenderEmail = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("VenderEmail")))
            strCustomerContactor = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("CustomerContactor")))
            strCustomerTel = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("CustomerTel")))
            strCustomerFax = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("CustomerFax")))
            strCustomerEmail = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("CustomerEmail")))
            lInMainCarType = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InMainCarType")))
            strInMainCarNum = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InMainCarNum")))
            cInMainOutQty = CDec(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InMainOutQty")))
            strInMainDriverName = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InMainDriverName")))
            strInMainDriverTel = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InMainDriverTel")))
            strInMainOrder = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InMainOrder")))
            strInMainPOCode = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InMainPOCode")))
            ' CInt throws for a value outside the Integer range, and that also ends the read with
            ' False.
            lInMainPalletCount = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InMainPalletCount")))
            strBuyAgentNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("BuyAgentNo")))
            strBuyAgentContactor = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("BuyAgentContactor")))
            strBuyAgentTel = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("BuyAgentTel")))
            strBuyAgentFax = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("BuyAgentFax")))
            strBuyAgentEmail = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("BuyAgentEmail")))
            strVenderName = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("VenderName")))
            strVenderContactorName = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("VenderContactorName")))
            strBuyAgentName = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("BuyAgentName")))
            strBuyAgentContactorName = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("BuyAgentContactorName")))
            strTruckCompanyName = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("TruckCompanyName")))
            strCustomerCode = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("CustomerCode")))
            strTransportCode = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("TransportCode")))
            strInBarCode = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InBarCode")))
            strInvoiceCode = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InvoiceCode")))
            dtStatusDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("StatusDate"))
            strStatusPersonNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("StatusPersonNo")))
            lWMSInnerType = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("WMSInnerType")))
            cInMainFeeWT = CDec(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InMainFeeWT")))
            strInFeeGrpNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InFeeGrpNo")))
            dtFeeStartDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("FeeStartDate"))
            lInFeePayType = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InFeePayType")))
            strInCostGrpNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("InCostGrpNo")))
            dtOrderInDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("OrderInDate"))
            strCustomerName = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("CustomerName")))
            strPackageNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("PackageNo")))
            strPackageNote = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("PackageNote")))
            lDamageQty = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("DamageQty")))
            strDamageNote = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("DamageNote")))
            strMark = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("Mark")))
            strStockCode = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("StockCode")))
            strLatestPersonNo = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("LatestPersonNo")))
            dtLatestDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("LatestDate"))
            strSizeCode = CStr(G_objService.SB_MyTrim(tabOneRec.Rows(0).Item("SizeCode")))
            lAirSeaType = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("AirSeaType")))
            lImExType = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("ImExType")))
            lFCLLCLFalg = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("FCLLCLFalg")))
            lTotalQty = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("TotalQty")))
            cTotalWt = CDec(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("TotalWt")))
            cTotalVol = CDec(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("TotalVol")))
            dtMakingPersonDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("MakingPersonDate"))
            lInOutFlag = CInt(G_objService.SB_MyVal(tabOneRec.Rows(0).Item("InOutFlag")))
            dtManifestDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("ManifestDate"))
            dtATADate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("ATADate"))
            ' Columns are read by name, so the order of these assignments does not have to match
            ' the table or the SQL builders.
            dtSuckerDate = G_objService.DB_MyDate(tabOneRec.Rows(0).Item("SuckerDate"))

            ' This line is reached only after every column above has been copied. A failure at any
            ' of them throws past it.
            Return True
        Catch ex As Exception
            ' The error goes only to the debug log, not to ErrorMessage. The caller sees
            ' False: LoadFromDB then clears the object, and Delete sets its own message.
            G_objService.Sys_WriteDebug("WMSInMain.LoadDataFromDB", ex.Message())
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets every column except InMainID, keyed by lInMainID. Text is
    ''' passed through SB_FormatSQLString inside single quotes. Dates are written with Format as
    ''' "yyyy-MM-dd HH:mm:ss" in 24-hour time. Numbers go in unquoted through CStr. A column
    ''' added to this class must also be added to GetInsertSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Public Function GetUpdateSQL() As String

        ' Example: for a freshly cleared object the text starts Update WMSInMain Set OrderBillID
        ' =-1,HBillID =-1,InMainType =0, and ends with SuckerDate ='1900-01-01 00:00:00' Where
        ' InMainID =-1.
        Dim strSQL As String = "Update WMSInMain Set "

        ' Each pair is written as the column name, a space, "=" and the value, followed by a comma
        ' with no space after it.
        strSQL = strSQL & "OrderBillID =" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "HBillID =" & CStr(lHBillID) & ","
        strSQL = strSQL & "InMainType =" & CStr(lInMainType) & ","
        ' SB_FormatSQLString is applied to every text value and to nothing else. Dates and numbers
        ' go into the statement without it.
        strSQL = strSQL & "InMainCode ='" & G_objService.SB_FormatSQLString(strInMainCode) & "',"
        ' Format uses HH for 24-hour hours and MM for months, with mm for minutes, so the cleared
        ' default is written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "InMainDate ='" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InMainTime ='" & G_objService.SB_FormatSQLString(strInMainTime) & "',"
        ' Numbers carry no quotes, so each must come out of CStr as plain numeric text for the
        ' statement to parse.
        strSQL = strSQL & "InMainQty =" & CStr(cInMainQty) & ","
        strSQL = strSQL & "InMainStatus =" & CStr(lInMainStatus) & ","
        strSQL = strSQL & "InMainNote ='" & G_objService.SB_FormatSQLString(strInMainNote) & "',"
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "InPersonNo ='" & G_objService.SB_FormatSQLString(strInPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "CommitFlag =" & CStr(lCommitFlag) & ","
        strSQL = strSQL & "CommitDate ='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CommitPersonNo ='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & "ConfirmFlag =" & CStr(lConfirmFlag) & ","
        strSQL = strSQL & "ConfirmDate ='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConfirmPersonNo ='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "InMainWT =" & CStr(cInMainWT) & ","
        strSQL = strSQL & "InMainVol =" & CStr(cInMainVol) & ","
        strSQL = strSQL & "InMainFlowNo ='" & G_objService.SB_FormatSQLString(strInMainFlowNo) & "',"
        strSQL = strSQL & "WareHouseNo ='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "OBLCode ='" & G_objService.SB_FormatSQLString(strOBLCode) & "',"
        strSQL = strSQL & "VenderNo ='" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strSQL = strSQL & "InCustomerNo ='" & G_objService.SB_FormatSQLString(strInCustomerNo) & "',"
        strSQL = strSQL & "InMainPkgQty =" & CStr(cInMainPkgQty) & ","
        strSQL = strSQL & "InContractCode ='" & G_objService.SB_FormatSQLString(strInContractCode) & "',"
        strSQL = strSQL & "VenderContactor ='" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "VenderTel ='" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "VenderFax ='" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "VenderEmail ='" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "CustomerContactor ='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "CustomerTel ='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "CustomerFax ='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "CustomerEmail ='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "InMainCarType =" & CStr(lInMainCarType) & ","
        strSQL = strSQL & "InMainCarNum ='" & G_objService.SB_FormatSQLString(strInMainCarNum) & "',"
        strSQL = strSQL & "InMainOutQty =" & CStr(cInMainOutQty) & ","
        strSQL = strSQL & "InMainDriverName ='" & G_objService.SB_FormatSQLString(strInMainDriverName) & "',"
        strSQL = strSQL & "InMainDriverTel ='" & G_objService.SB_FormatSQLString(strInMainDriverTel) & "',"
        strSQL = strSQL & "InMainOrder ='" & G_objService.SB_FormatSQLString(strInMainOrder) & "',"
        strSQL = strSQL & "InMainPOCode ='" & G_objService.SB_FormatSQLString(strInMainPOCode) & "',"
        strSQL = strSQL & "InMainPalletCount =" & CStr(lInMainPalletCount) & ","
        strSQL = strSQL & "BuyAgentNo ='" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "BuyAgentContactor ='" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "BuyAgentTel ='" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "BuyAgentFax ='" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "BuyAgentEmail ='" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "VenderName ='" & G_objService.SB_FormatSQLString(strVenderName) & "',"
        strSQL = strSQL & "VenderContactorName ='" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "BuyAgentName ='" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "BuyAgentContactorName ='" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "TruckCompanyName ='" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "CustomerCode ='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "TransportCode ='" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & "InBarCode ='" & G_objService.SB_FormatSQLString(strInBarCode) & "',"
        strSQL = strSQL & "InvoiceCode ='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "StatusDate ='" & Format(dtStatusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StatusPersonNo ='" & G_objService.SB_FormatSQLString(strStatusPersonNo) & "',"
        strSQL = strSQL & "WMSInnerType =" & CStr(lWMSInnerType) & ","
        strSQL = strSQL & "InMainFeeWT =" & CStr(cInMainFeeWT) & ","
        strSQL = strSQL & "InFeeGrpNo ='" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        strSQL = strSQL & "FeeStartDate ='" & Format(dtFeeStartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InFeePayType =" & CStr(lInFeePayType) & ","
        strSQL = strSQL & "InCostGrpNo ='" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        strSQL = strSQL & "OrderInDate ='" & Format(dtOrderInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomerName ='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "PackageNote ='" & G_objService.SB_FormatSQLString(strPackageNote) & "',"
        strSQL = strSQL & "DamageQty =" & CStr(lDamageQty) & ","
        strSQL = strSQL & "DamageNote ='" & G_objService.SB_FormatSQLString(strDamageNote) & "',"
        strSQL = strSQL & "Mark ='" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "StockCode ='" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SizeCode ='" & G_objService.SB_FormatSQLString(strSizeCode) & "',"
        strSQL = strSQL & "AirSeaType =" & CStr(lAirSeaType) & ","
        strSQL = strSQL & "ImExType =" & CStr(lImExType) & ","
        ' The column keeps the spelling FCLLCLFalg here, as in GetInsertSQL and LoadDataFromDB.
        strSQL = strSQL & "FCLLCLFalg =" & CStr(lFCLLCLFalg) & ","
        strSQL = strSQL & "TotalQty =" & CStr(lTotalQty) & ","
        strSQL = strSQL & "TotalWt =" & CStr(cTotalWt) & ","
        strSQL = strSQL & "TotalVol =" & CStr(cTotalVol) & ","
        strSQL = strSQL & "MakingPersonDate ='" & Format(dtMakingPersonDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InOutFlag =" & CStr(lInOutFlag) & ","
        strSQL = strSQL & "ManifestDate ='" & Format(dtManifestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ATADate ='" & Format(dtATADate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' This last pair has no trailing comma, so a column appended after it must add the
        ' comma here.
        strSQL = strSQL & "SuckerDate ='" & Format(dtSuckerDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The leading space keeps "Where" apart from the closing quote of the last value.
        strSQL = strSQL & " Where InMainID =" & CStr(lInMainID)

        ' The text is only built and returned, and SaveToDB is what runs it. A caller of this
        ' public method can look at the statement without sending it.
        Return strSQL

    End Function

    ''' <summary>
    ''' The column list and the value list are matched by position, so they must stay in the
    ''' same order and the same count. A shift in one of them puts values in the wrong columns,
    ''' and this may raise no error when the types happen to fit. InMainID is left out so the
    ''' database assigns it.
    ''' </summary>
    Public Function GetInsertSQL() As String

        Dim strSQL As String

        ' The statement lists 88 columns and 88 values, with the columns in the same order as in
        ' GetUpdateSQL.
        strSQL = "Insert Into WMSInMain ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "InMainType,"
        strSQL = strSQL & "InMainCode,"
        strSQL = strSQL & "InMainDate,"
        strSQL = strSQL & "InMainTime,"
        strSQL = strSQL & "InMainQty,"
        strSQL = strSQL & "InMainStatus,"
        strSQL = strSQL & "InMainNote,"
        ' MakingDate is the tenth column and pairs with the tenth value, dtMakingDate. Counting
        ' positions like this checks the pairing after an edit.
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "InPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "CommitPersonNo,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "InMainWT,"
        strSQL = strSQL & "InMainVol,"
        strSQL = strSQL & "InMainFlowNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "OBLCode,"
        strSQL = strSQL & "VenderNo,"
        strSQL = strSQL & "InCustomerNo,"
        strSQL = strSQL & "InMainPkgQty,"
        strSQL = strSQL & "InContractCode,"
        strSQL = strSQL & "VenderContactor,"
        strSQL = strSQL & "VenderTel,"
        strSQL = strSQL & "VenderFax,"
        strSQL = strSQL & "VenderEmail,"
        strSQL = strSQL & "CustomerContactor,"
        strSQL = strSQL & "CustomerTel,"
        strSQL = strSQL & "CustomerFax,"
        strSQL = strSQL & "CustomerEmail,"
        strSQL = strSQL & "InMainCarType,"
        strSQL = strSQL & "InMainCarNum,"
        strSQL = strSQL & "InMainOutQty,"
        strSQL = strSQL & "InMainDriverName,"
        strSQL = strSQL & "InMainDriverTel,"
        strSQL = strSQL & "InMainOrder,"
        strSQL = strSQL & "InMainPOCode,"
        strSQL = strSQL & "InMainPalletCount,"
        strSQL = strSQL & "BuyAgentNo,"
        strSQL = strSQL & "BuyAgentContactor,"
        strSQL = strSQL & "BuyAgentTel,"
        strSQL = strSQL & "BuyAgentFax,"
        strSQL = strSQL & "BuyAgentEmail,"
        strSQL = strSQL & "VenderName,"
        strSQL = strSQL & "VenderContactorName,"
        strSQL = strSQL & "BuyAgentName,"
        strSQL = strSQL & "BuyAgentContactorName,"
        strSQL = strSQL & "TruckCompanyName,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "TransportCode,"
        strSQL = strSQL & "InBarCode,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "StatusDate,"
        strSQL = strSQL & "StatusPersonNo,"
        strSQL = strSQL & "WMSInnerType,"
        strSQL = strSQL & "InMainFeeWT,"
        strSQL = strSQL & "InFeeGrpNo,"
        strSQL = strSQL & "FeeStartDate,"
        strSQL = strSQL & "InFeePayType,"
        strSQL = strSQL & "InCostGrpNo,"
        strSQL = strSQL & "OrderInDate,"
        strSQL = strSQL & "CustomerName,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "PackageNote,"
        strSQL = strSQL & "DamageQty,"
        strSQL = strSQL & "DamageNote,"
        strSQL = strSQL & "Mark,"
        strSQL = strSQL & "StockCode,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "SizeCode,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "FCLLCLFalg,"
        strSQL = strSQL & "TotalQty,"
        strSQL = strSQL & "TotalWt,"
        strSQL = strSQL & "TotalVol,"
        strSQL = strSQL & "MakingPersonDate,"
        strSQL = strSQL & "InOutFlag,"
        strSQL = strSQL & "ManifestDate,"
        strSQL = strSQL & "ATADate,"
        ' This last column has no trailing comma; a new column added after it needs one here
        ' and a matching value below.
        strSQL = strSQL & "SuckerDate"
        ' The column list closes and the value list opens in a single append.
        strSQL = strSQL & ") Values("

        ' Integers and decimals are appended through VB's implicit string conversion, without
        ' quotes, the same as the CStr values in GetUpdateSQL.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lInMainType & ","
        ' Text values are built from an opening quote, SB_FormatSQLString of the field, a closing
        ' quote and a comma, the same encoding GetUpdateSQL uses.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainCode) & "',"
        ' Dates use the same Format pattern as in GetUpdateSQL, so an inserted row and an updated
        ' row store the same text for the same DateTime.
        strSQL = strSQL & "'" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainTime) & "',"
        strSQL = strSQL & cInMainQty & ","
        strSQL = strSQL & lInMainStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainNote) & "',"
        ' This tenth value, dtMakingDate, lines up with MakingDate, the tenth column above.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & lCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & cInMainWT & ","
        strSQL = strSQL & cInMainVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInCustomerNo) & "',"
        strSQL = strSQL & cInMainPkgQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInContractCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & lInMainCarType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainCarNum) & "',"
        strSQL = strSQL & cInMainOutQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainDriverName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainDriverTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainOrder) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainPOCode) & "',"
        strSQL = strSQL & lInMainPalletCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & Format(dtStatusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStatusPersonNo) & "',"
        strSQL = strSQL & lWMSInnerType & ","
        strSQL = strSQL & cInMainFeeWT & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        strSQL = strSQL & "'" & Format(dtFeeStartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lInFeePayType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNote) & "',"
        strSQL = strSQL & lDamageQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDamageNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSizeCode) & "',"
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & lFCLLCLFalg & ","
        strSQL = strSQL & lTotalQty & ","
        strSQL = strSQL & cTotalWt & ","
        strSQL = strSQL & cTotalVol & ","
        strSQL = strSQL & "'" & Format(dtMakingPersonDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lInOutFlag & ","
        strSQL = strSQL & "'" & Format(dtManifestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtATADate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' This last value closes its quote with no comma. It must stay paired with SuckerDate,
        ' the last name in the column list.
        strSQL = strSQL & "'" & Format(dtSuckerDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' Example: for a cleared object the values start with -1,-1,0, for OrderBillID, HBillID
        ' and InMainType, and end with '1900-01-01 00:00:00' for SuckerDate.
        strSQL = strSQL & ")"

        Return strSQL

    End Function

    ''' <summary>
    ''' Resets to the state of an unsaved record. The ID and the two bill IDs become -1, other
    ''' numbers 0, strings empty, every date the same default, and the status UnSync, so the
    ''' next SaveToDB inserts. strErrorMsg is left as it was.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Fields are assigned directly, not through the properties. ChangeObjStatus never runs
        ' here, so the status set first stays UnSync.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_UnSync
        ' -1 is the "not stored" value that LoadFromDB, CopyFromDB and Delete test with "< 0".
        lInMainID = -1
        lOrderBillID = -1
        lHBillID = -1
        lInMainType = 0
        strInMainCode = ""
        ' The date columns are always written by both SQL builders, so a cleared record saves
        ' this default date rather than leaving the column empty.
        dtInMainDate = CDate("1900-01-01")
        strInMainTime = ""
        cInMainQty = 0D
        lInMainStatus = 0
        strInMainNote = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strInPersonNo = ""
        strDepartmentNo = ""
        lCommitFlag = 0
        dtCommitDate = CDate("1900-01-01")
        strCommitPersonNo = ""
        lConfirmFlag = 0
        dtConfirmDate = CDate("1900-01-01")
        strConfirmPersonNo = ""
        cInMainWT = 0D
        cInMainVol = 0D
        strInMainFlowNo = ""
        strWareHouseNo = ""
        strOBLCode = ""
        strVenderNo = ""
        strInCustomerNo = ""
        cInMainPkgQty = 0D
        strInContractCode = ""
        strVenderContactor = ""
        strVenderTel = ""
        strVenderFax = ""
        strVenderEmail = ""
        strCustomerContactor = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        lInMainCarType = 0
        strInMainCarNum = ""
        cInMainOutQty = 0D
        strInMainDriverName = ""
        strInMainDriverTel = ""
        strInMainOrder = ""
        strInMainPOCode = ""
        lInMainPalletCount = 0
        strBuyAgentNo = ""
        strBuyAgentContactor = ""
        strBuyAgentTel = ""
        strBuyAgentFax = ""
        strBuyAgentEmail = ""
        strVenderName = ""
        strVenderContactorName = ""
        strBuyAgentName = ""
        strBuyAgentContactorName = ""
        strTruckCompanyName = ""
        strCustomerCode = ""
        strTransportCode = ""
        strInBarCode = ""
        strInvoiceCode = ""
        dtStatusDate = CDate("1900-01-01")
        strStatusPersonNo = ""
        lWMSInnerType = 0
        cInMainFeeWT = 0D
        strInFeeGrpNo = ""
        dtFeeStartDate = CDate("1900-01-01")
        lInFeePayType = 0
        strInCostGrpNo = ""
        dtOrderInDate = CDate("1900-01-01")
        strCustomerName = ""
        strPackageNo = ""
        strPackageNote = ""
        lDamageQty = 0
        strDamageNote = ""
        strMark = ""
        strStockCode = ""
        strLatestPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strSizeCode = ""
        lAirSeaType = 0
        lImExType = 0
        lFCLLCLFalg = 0
        lTotalQty = 0
        cTotalWt = 0D
        cTotalVol = 0D
        dtMakingPersonDate = CDate("1900-01-01")
        lInOutFlag = 0
        dtManifestDate = CDate("1900-01-01")
        dtATADate = CDate("1900-01-01")
        ' dtSuckerDate is the last field reset. A field not listed here keeps its previous value
        ' through ClearData, so a new column needs a line in this method too.
        dtSuckerDate = CDate("1900-01-01")
    End Sub

    ''' <summary>
    ''' Called only from the constructor, and it does nothing but call ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' This drives all change tracking. Only New moves to Synced, so a stored record with no
    ''' pending edits becomes due for an UPDATE on its first real change. UnSync stays UnSync,
    ''' so a never-stored or copied record is still inserted. Synced is already due for an
    ''' update. Download is left alone, and SaveToDB rejects that state.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case (lObjStatus)
            Case SysConst.SysObjStatusConstants.SysObjStatus_UnSync

            Case SysConst.SysObjStatusConstants.SysObjStatus_Synced

            Case SysConst.SysObjStatusConstants.SysObjStatus_New
                ' Example: after LoadFromDB and a successful SaveToDB the status is New. Setting
                ' Mark to new text reaches here and makes it Synced, so the next SaveToDB sends an
                ' UPDATE. Setting Mark to its current text returns in the setter before this
                ' method is reached.
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Synced

            Case SysConst.SysObjStatusConstants.SysObjStatus_Download

        End Select

    End Sub

End Class
