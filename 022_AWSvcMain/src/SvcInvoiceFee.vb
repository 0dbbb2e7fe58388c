Option Strict Off
Option Explicit On

'*********************************************************************
' Purpose:      SvcInvoiceFee Information Class for SvcInvoiceFee Table
'********************************************************************

Public Class SvcInvoiceFee
	Inherits CalvoBex.SysBaseCargo
	
	'  Declare Object Status Enumerated Type
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	' Private Data Member
	Private strErrorMsg As String
	''' <summary>
	''' Primary key of the loaded row. LoadFromDB, CopyFromDB and Delete use it when called without
	''' a key, and a value of -1 means the object holds no row.
	''' </summary>
	Private lInvoiceFeeID As Integer
	''' <summary>
	''' Parent invoice key. UpdateInvo recalculates that invoice's fees only while this is above
	''' zero.
	''' </summary>
	Private lInvoiceID As Integer
	Private strFeeTypeNo As String
	Private cUnit As Decimal
	Private cUnitPrice As Decimal
	Private cFeeAmount As Decimal
	Private lCreditDebitType As Integer
	Private strFeeNote As String
	Private cPrintAmount As Decimal
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private dtLatestDate As Date
	Private strLatestPersonNo As String
	''' <summary>
	''' Passed through modOrderBill.CheckTaxRate at the start of every connected save, and the
	''' returned value is kept here.
	''' </summary>
	Private cTaxAmount As Decimal
	Private strPrintFeeName As String
	Private strBLCode As String
	Private lUnitType As Integer
	
	
	' Public init code
	' Call the init code from constructor method this class

    Public Sub New()
        ' Call the method which initial the variables.
        Me.SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Every database method below goes through G_objService. This method replaces it only when the
    ''' given service reports a live connection; otherwise it keeps the previous one and returns
    ''' False.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If Not objSvc.DB_IsConnect Then Return False

        G_objService = objSvc
        Return True

    End Function

    ''' <summary>
    ''' The setter lets a caller force the save path. For example, setting O_STATUS_MODIFIED on an
    ''' unchanged object makes SaveToDB run an update, and setting O_STATUS_NOCHG makes it skip
    ''' writing.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                ' Assign the value to object status member
                lObjStatus = Value

            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' when call this property to get the last error message
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so changing the key alone
    ''' does not mark the object modified. GetUpdateSQL still uses it in its Where clause.
    ''' </summary>
    Public Property InvoiceFeeID() As Integer
        Get
            ' Output the value to object variable
            InvoiceFeeID = lInvoiceFeeID
        End Get
        Set(ByVal Value As Integer)
            lInvoiceFeeID = Value

        End Set
    End Property
    Public Property InvoiceID() As Integer
        Get
            ' Output the value to object variable
            InvoiceID = lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            ' Each setter compares before assigning, so storing the same value leaves the status
            ' alone. A real change goes through ChangeObjStatus, which turns a loaded, unchanged
            ' record into a modified one.
            If lInvoiceID <> Value Then
                ' Assign the value to object variable
                lInvoiceID = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property FeeTypeNo() As String
        Get
            ' Output the value to object variable
            FeeTypeNo = strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNo <> Value Then
                ' Assign the value to object variable
                strFeeTypeNo = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property Unit() As Decimal
        Get
            ' Output the value to object variable
            Unit = cUnit
        End Get
        Set(ByVal Value As Decimal)
            If cUnit <> Value Then
                ' Assign the value to object variable
                cUnit = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property UnitPrice() As Decimal
        Get
            ' Output the value to object variable
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                ' Assign the value to object variable
                cUnitPrice = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property FeeAmount() As Decimal
        Get
            ' Output the value to object variable
            FeeAmount = cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeAmount <> Value Then
                ' Assign the value to object variable
                cFeeAmount = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property CreditDebitType() As Integer
        Get
            ' Output the value to object variable
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            If lCreditDebitType <> Value Then
                ' Assign the value to object variable
                lCreditDebitType = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property FeeNote() As String
        Get
            ' Output the value to object variable
            FeeNote = strFeeNote
        End Get
        Set(ByVal Value As String)
            If strFeeNote <> Value Then
                ' Assign the value to object variable
                strFeeNote = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property PrintAmount() As Decimal
        Get
            ' Output the value to object variable
            PrintAmount = cPrintAmount
        End Get
        Set(ByVal Value As Decimal)
            If cPrintAmount <> Value Then
                ' Assign the value to object variable
                cPrintAmount = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            ' Output the value to object variable
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                ' Assign the value to object variable
                dtMakingDate = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            ' Output the value to object variable
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                ' Assign the value to object variable
                strMakingPersonNo = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property LatestDate() As Date
        Get
            ' Output the value to object variable
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            ' This value is only kept in memory. Both the insert and the update write the time
            ' from SB_GetTimeNow to the column instead.
            If dtLatestDate <> Value Then
                ' Assign the value to object variable
                dtLatestDate = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property LatestPersonNo() As String
        Get
            ' Output the value to object variable
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            ' Only the update statement writes this value; the insert writes LG_GetParaStr(101) in
            ' its place.
            If strLatestPersonNo <> Value Then
                ' Assign the value to object variable
                strLatestPersonNo = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
    Public Property TaxAmount() As Decimal
        Get
            ' Output the value to object variable
            TaxAmount = cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTaxAmount <> Value Then
                ' Assign the value to object variable
                cTaxAmount = Value

                ' Change the status to modify
                Call ChangeObjStatus()

            End If
        End Set
    End Property
	Public Property PrintFeeName() As String
		Get
			' Output the value to object variable
			PrintFeeName = strPrintFeeName
		End Get
		Set(ByVal Value As String)
			If strPrintFeeName <> Value Then
				' Assign the value to object variable
				strPrintFeeName = Value
				
				' Change the status to modify
				Call ChangeObjStatus()
				
			End If
		End Set
	End Property
	Public Property BLCode() As String
		Get
			' Output the value to object variable
			BLCode = strBLCode
		End Get
		Set(ByVal Value As String)
			If strBLCode <> Value Then
				' Assign the value to object variable
				strBLCode = Value
				
				' Change the status to modify
				Call ChangeObjStatus()
				
			End If
		End Set
	End Property
	Public Property UnitType() As Integer
		Get
			' Output the value to object variable
			UnitType = lUnitType
		End Get
		Set(ByVal Value As Integer)
			If lUnitType <> Value Then
				' Assign the value to object variable
				lUnitType = Value
				
				' Change the status to modify
				Call ChangeObjStatus()
				
			End If
		End Set
    End Property

    ''' <summary>
    ''' Fills the fields from the row with the given key and marks the object unchanged. Any
    ''' failure, including a missing row, goes through ClearData, which leaves the object empty with
    ''' status O_STATUS_NEW and key -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        ' Return: False as failure, or True otherwise.

        ' Purpose: Load the SvcInvoiceFee Data from SvcInvoiceFee Table by using
        ' the Primary Key.


        If lKey < 0 Then lKey = lInvoiceFeeID

        ' After defaulting, a negative key means the object holds no row, as right after
        ' ClearData. The method then returns False without clearing data or setting a message.
        If lKey < 0 Then Return False

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' The key is stored only after the fields are read, so lInvoiceFeeID always matches
            ' the row that was loaded.
            If Me.LoadDataFromDB(lKey) Then
                lInvoiceFeeID = lKey
                LoadFromDB = True
            Else
                ' A missing row sets no message of its own, so ErrorMessage only gains the runtime
                ' error text, if there is any.
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Change the current status to mark the new data load
        ' from database.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NOCHG

        Exit Function
ErrorHandler:
        ' Something is wrong when go into here

        Call ClearData()

        ' Nothing here ever resets strErrorMsg, so messages from earlier failures stay in front of
        ' this one.
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False

    End Function
    ''' <summary>
    ''' Prepares the object as a new record copied from an existing row, so the next SaveToDB
    ''' inserts a duplicate instead of updating. Failure is reported only by the False result and by
    ''' LoadFromDB's message.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Return: False as failure, or True otherwise.

        ' Purpose: Copy the SvcInvoiceFee Data from SvcInvoiceFee Table by using
        ' the Primary Key.

        If lKey < 0 Then lKey = lInvoiceFeeID

        If lKey < 0 Then Return False

        ' When the requested row is already loaded and unchanged, the values in memory are reused
        ' without reading the database. The key is cleared to -1 as below; GetInsertSQL omits
        ' InvoiceFeeID and SaveToDB sets the new ID.
        If lKey = lInvoiceFeeID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NOCHG Then
            lInvoiceFeeID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NEW
            Return True
        End If

        ' Otherwise the row is reloaded and the key is cleared to -1, so the object no longer
        ' refers to the source record.
        If LoadFromDB(lKey) = True Then
            ' Copy it

            lInvoiceFeeID = -1

            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NEW

            Return True

        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Chooses insert or update from lObjStatus. After either one succeeds, it recalculates the
    ''' parent invoice through UpdateInvo and marks the object unchanged, so a second call writes
    ''' nothing. An unchanged object returns True without touching the database or the invoice.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler

        ' Return: False as failure, or True otherwise.

        ' Purpose: Save the SvcInvoiceFee Data to database by checking the object
        ' status member to decide call Insert or update SQL statement for
        ' database..
        ' The Primary Key hasn't been changed.
        Dim strSQL As String

        If G_objService.DB_IsConnect() = True Then

            ' This runs before the Select, so both the insert and the update statements carry the
            ' checked value.
            cTaxAmount = modOrderBill.CheckTaxRate(cTaxAmount)

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NEW
                    ' User call object to insert into database
                    strSQL = GetInsertSQL()

                    ' The insert path gets its key from the database. A result of zero or less
                    ' counts as failure, and the status stays O_STATUS_NEW, so the save can be
                    ' tried again.
                    lInvoiceFeeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInvoiceFeeID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NOCHG
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                    ' Reached only after a successful insert, because the failure branch jumps to
                    ' the handler. The invoice total is therefore never recalculated for a row
                    ' that was not written.
                    UpdateInvo()

                Case CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_MODIFIED
                    ' User call object to Update the primary key data.

                    ' Build the updating SQL statement
                    strSQL = Me.GetUpdateSQL()

                    ' On failure the status stays O_STATUS_MODIFIED, so a later call tries the
                    ' update again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NOCHG
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If

                    UpdateInvo()

                Case CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NOCHG

                    SaveToDB = True

                ' Handles any status other than the three above, such as a value forced through
                ' the ObjStatus setter.
                Case Else
                    ' This Else Phrase is used to process the Unknow situation
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Exit Function
ErrorHandler:
        ' Unlike LoadFromDB, a failed save keeps all fields as they were, so the caller can
        ' correct them and call again.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Removes the row with the given key, or the current row when no key is passed. It then
    ''' recalculates the parent invoice and empties the object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        ' Return: False as failure, or True otherwise.

        ' Purpose: Delete the SvcInvoiceFee Data from database by using
        ' the Primary Key.

        Dim strSQL As String

        If lKey < 0 Then lKey = lInvoiceFeeID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' Loading first fills lInvoiceID, which UpdateInvo needs to find the parent invoice. The
        ' result is not checked. If the row does not exist, LoadFromDB clears the object,
        ' lInvoiceID becomes -1 and the recalculation is skipped, but the delete statement still
        ' runs.
        LoadFromDB(lKey)

        Delete = False
        If G_objService.DB_IsConnect() = True Then
            ' Build the SQL statement Delete  
            strSQL = "Delete SvcInvoiceFee " & _
                    "Where InvoiceFeeID= " & lKey
            ' The statement uses lKey rather than lInvoiceFeeID, so it targets the requested row
            ' even when the load above cleared the object.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If

            ' Runs after the row is gone, so the recalculated total no longer includes this fee.
            Call UpdateInvo()

            Delete = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Clear all data properties in the object
        Call ClearData()

        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Reads all columns of one row into the fields without changing the status or the key;
    ''' LoadFromDB sets both. Returns False when no row matches.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo ErrorHandler

        ' Return: False as failure, or True otherwise.

        ' Purpose: Load the SvcInvoiceFee Data from SvcInvoiceFee Table by using
        ' the Primary Key.

        Dim m_rs As ADODB.Recordset

        ' Build the loading SQL command for SvcInvoiceFee table
        m_rs = G_objService.DB_ExecSelectSQL("Select * From SvcInvoiceFee " & _
                    "Where InvoiceFeeID = " & lKey, False)
        ' Each column read goes through SB_MyVal, SB_MyTrim or DB_MyDate. A column missing from
        ' the table raises an error that lands in the handler below.
        If m_rs.EOF() = True Then

            LoadDataFromDB = False

            m_rs.Close()
            Exit Function
        End If

        ' The result is set to True before the fields are read. If a read fails, the handler
        ' returns False, and the fields assigned before the failing column keep their new values.
        LoadDataFromDB = True


        lInvoiceID = G_objService.SB_MyVal(m_rs.Fields("InvoiceID").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(m_rs.Fields("FeeTypeNo").Value)
        cUnit = G_objService.SB_MyVal(m_rs.Fields("Unit").Value)
        cUnitPrice = G_objService.SB_MyVal(m_rs.Fields("UnitPrice").Value)
        cFeeAmount = G_objService.SB_MyVal(m_rs.Fields("FeeAmount").Value)
        lCreditDebitType = G_objService.SB_MyVal(m_rs.Fields("CreditDebitType").Value)
        strFeeNote = G_objService.SB_MyTrim(m_rs.Fields("FeeNote").Value)
        cPrintAmount = G_objService.SB_MyVal(m_rs.Fields("PrintAmount").Value)
        dtMakingDate = G_objService.DB_MyDate(m_rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(m_rs.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(m_rs.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(m_rs.Fields("LatestPersonNo").Value)
        cTaxAmount = G_objService.SB_MyVal(m_rs.Fields("TaxAmount").Value)
        strPrintFeeName = G_objService.SB_MyTrim(m_rs.Fields("PrintFeeName").Value)
		strBLCode = G_objService.SB_MyTrim(m_rs.Fields("BLCode").Value)
		lUnitType = G_objService.SB_MyVal(m_rs.Fields("UnitType").Value)
		m_rs.Close()
		
		Exit Function
ErrorHandler: 
		strErrorMsg = strErrorMsg & ErrorToString()
		If Not m_rs Is Nothing AndAlso m_rs.State <> ADODB.ObjectStateEnum.adStateClosed Then m_rs.Close()
		Return False
		
	End Function
	
	''' <summary>
	''' Writes every column except the key from the current fields. Text goes through
	''' SB_FormatSQLString inside single quotes, and numbers are appended as they are.
	''' </summary>
	Private Function GetUpdateSQL() As String
		' Purpose: Build the update SQL Command for SvcInvoiceFee Table
		
        Dim strSQL As String

        strSQL = "Update SvcInvoiceFee Set "


        strSQL = strSQL & "InvoiceID=" & lInvoiceID & ","
        strSQL = strSQL & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & "Unit=" & cUnit & ","
        strSQL = strSQL & "UnitPrice=" & cUnitPrice & ","
        strSQL = strSQL & "FeeAmount=" & cFeeAmount & ","
        strSQL = strSQL & "CreditDebitType=" & lCreditDebitType & ","
        strSQL = strSQL & "FeeNote='" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSQL = strSQL & "PrintAmount=" & cPrintAmount & ","
        ' The date is formatted with a 24-hour clock, so a time of 2:05:09 in the afternoon is
        ' written as 14:05:09.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Every update restamps this column with the time from SB_GetTimeNow, whatever the
        ' LatestDate property holds.
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "TaxAmount=" & cTaxAmount & ","
        strSQL = strSQL & "PrintFeeName='" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strSQL = strSQL & "UnitType=" & lUnitType & ","
        strSQL = strSQL & "BLCode='" & G_objService.SB_FormatSQLString(strBLCode) & "'"
        ' The Where clause uses the key in memory. It must still be the loaded row's key, because
        ' the InvoiceFeeID setter can change it without marking the object modified.
        strSQL = strSQL & " Where InvoiceFeeID=" & lInvoiceFeeID

        GetUpdateSQL = strSQL

    End Function
	''' <summary>
	''' Builds the insert from the current fields. The column list and the value list must stay in
	''' the same order, with UnitType before BLCode; this differs from the column order in the
	''' update statement.
	''' </summary>
	Public Function GetInsertSQL() As String
		' Purpose: Build the insert SQL Command for SvcInvoiceFee Table
		
        Dim strSQL As String

        strSQL = "Insert Into SvcInvoiceFee ("

        strSQL = strSQL & "InvoiceID,"
        strSQL = strSQL & "FeeTypeNo,"
        strSQL = strSQL & "Unit,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "CreditDebitType,"
        strSQL = strSQL & "FeeNote,"
        strSQL = strSQL & "PrintAmount,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "TaxAmount,"
        strSQL = strSQL & "PrintFeeName,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "BLCode"

        strSQL = strSQL & ") Values("
        
        strSQL = strSQL & lInvoiceID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & cUnit & ","
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & cFeeAmount & ","
        strSQL = strSQL & lCreditDebitType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSQL = strSQL & cPrintAmount & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        ' LatestPersonNo is filled from G_objService.LG_GetParaStr(101) rather than from the
        ' LatestPersonNo property.
        strSQL = strSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & cTaxAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strSQL = strSQL & lUnitType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "'"

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every field to its empty default and the status to O_STATUS_NEW. strErrorMsg is not
    ''' touched, so earlier messages survive. LoadFromDB calls this on failure, and Delete calls it
    ''' after success.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' Purpose: Clear all class data variables and retuen the value with nothing.

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NEW
        ' With both keys at -1, a call without an explicit key is refused, and UpdateInvo does not
        ' recalculate.
        lInvoiceFeeID = -1
        lInvoiceID = -1
        strFeeTypeNo = ""
        cUnit = 0

        cUnitPrice = 0
        cFeeAmount = 0
        lCreditDebitType = 1

        strFeeNote = ""
        cPrintAmount = 0
        ' With Option Strict Off, this string is converted to a Date at run time.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""

        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        ' Default tax amount. SaveToDB still passes it through CheckTaxRate before writing.
        cTaxAmount = 1000
        strPrintFeeName = ""
		strBLCode = ""
		lUnitType = 0
		
	End Sub
	Private Sub SetDefaultNew()
		' This method is used to set the default status for the new object
		
		Call ClearData()
		
	End Sub
	''' <summary>
	''' Only an unchanged record moves to modified. A new object stays new, so its first save still
	''' inserts, and a modified one stays modified; any other status is left as it is.
	''' </summary>
	Private Sub ChangeObjStatus()
		' When see the changing for loaded data of object to change to modify status
		
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NEW, CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_MODIFIED
				' doing nothing
			Case CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_NOCHG
				' Change the nomral status to state of modified
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.O_STATUS_MODIFIED
			Case Else
				
		End Select
		
	End Sub
	
	''' <summary>
	''' Creates a new SvcInvoice on the same service and asks it to recheck the total fees of the
	''' parent invoice. The result of SetService is not checked.
	''' </summary>
	Private Sub UpdateInvo()
		Dim SvcInvoice As New SvcInvoice
		
		SvcInvoice.SetService(G_objService)
		
		' A cleared object has lInvoiceID -1, so nothing is recalculated for it.
		If lInvoiceID > 0 Then
			Call SvcInvoice.CheckAccountTotalFee(lInvoiceID)
		End If
		
	End Sub
End Class
