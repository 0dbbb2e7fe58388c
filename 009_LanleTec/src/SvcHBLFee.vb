' Maps one row of the SvcHBLFee table onto an in-memory object and tracks whether that row needs
' an insert, an update or no write. Setters record edits through ChangeObjStatus, LoadFromDB fills
' the fields through LoadDataFromDB, and SaveToDB picks GetInsertSQL or GetUpdateSQL from the
' status. Every database call goes through G_objService, which SetService assigns once the
' connection reports connected. A key of -1 marks an object with no row, and ClearData restores
' that state. CopyFromDB loads a row and then drops its key, so the next save writes a new row.
Imports System
Imports System.Data
Imports ADODB
Imports CalvoBex.SysConst

Public Class SvcHBLFee
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: SysNull inserts, SysUpdate updates, SysLoad writes nothing, and any other
    ''' value is rejected.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants 
    Private strErrorMsg As String 
    ''' <summary>
    ''' Primary key of the row. The value -1, set by ClearData, means no row, and it makes the
    ''' argument-less LoadFromDB, CopyFromDB and Delete return False.
    ''' </summary>
    Private lHBLFeeID As Integer 
    Private lOrderBillID As Integer 
    Private lHBillID As Integer 
    Private strFeeTypeNo As String 
    Private strFeeTypeName As String 
    Private cFeeAmount As Decimal 
    Private lCurrencyType As Integer 
    Private lUnitType As Integer 
    Private lPerType As Integer 
    Private cUnitPrice As Decimal 
    Private cUnit As Decimal 
    Private lFeePayType As Integer 


    ''' <summary>
    ''' Starts as an empty object with status SysNull and key -1, so the first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only a connected service is stored. On False, G_objService is left as it was.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Assigning this bypasses ChangeObjStatus, so a caller can force SaveToDB to insert (SysNull)
    ''' or to skip writing (SysLoad).
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lValue As SysObjStatusConstants)
            If lObjStatus <> lValue Then
                lObjStatus = lValue
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String

        Get
            Return strErrorMsg
        End Get

    End Property

    ''' <summary>
    ''' Unlike the other setters, changing the key does not mark the object as changed. It only
    ''' chooses which row LoadFromDB, Delete and GetUpdateSQL target.
    ''' </summary>
    Public Property HBLFeeID() As Integer

        Get
            Return lHBLFeeID
        End Get
        Set(ByVal lValue As Integer)

            lHBLFeeID = lValue
        End Set

    End Property
    ''' <summary>
    ''' This setter and the ones after it call ChangeObjStatus only when the value really differs,
    ''' so assigning the same value leaves a loaded object at SysLoad and SaveToDB skips the write.
    ''' </summary>
    Public Property OrderBillID() As Integer

        Get
            Return lOrderBillID
        End Get
        Set(ByVal lValue As Integer)
            If lOrderBillID <> lValue Then
                lOrderBillID = lValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property HBillID() As Integer

        Get
            Return lHBillID
        End Get
        Set(ByVal lValue As Integer)
            If lHBillID <> lValue Then
                lHBillID = lValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property FeeTypeNo() As String

        Get
            Return strFeeTypeNo
        End Get
        Set(ByVal strValue As String)
            If strFeeTypeNo <> strValue Then
                strFeeTypeNo = strValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property FeeTypeName() As String

        Get
            Return strFeeTypeName
        End Get
        Set(ByVal strValue As String)
            If strFeeTypeName <> strValue Then
                strFeeTypeName = strValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property FeeAmount() As Decimal

        Get
            Return cFeeAmount
        End Get
        Set(ByVal cValue As Decimal )
            If cFeeAmount <> cValue Then
                cFeeAmount = cValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property CurrencyType() As Integer

        Get
            Return lCurrencyType
        End Get
        Set(ByVal lValue As Integer)
            If lCurrencyType <> lValue Then
                lCurrencyType = lValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property UnitType() As Integer

        Get
            Return lUnitType
        End Get
        Set(ByVal lValue As Integer)
            If lUnitType <> lValue Then
                lUnitType = lValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property PerType() As Integer

        Get
            Return lPerType
        End Get
        Set(ByVal lValue As Integer)
            If lPerType <> lValue Then
                lPerType = lValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property UnitPrice() As Decimal

        Get
            Return cUnitPrice
        End Get
        Set(ByVal cValue As Decimal )
            If cUnitPrice <> cValue Then
                cUnitPrice = cValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property Unit() As Decimal

        Get
            Return cUnit
        End Get
        Set(ByVal cValue As Decimal )
            If cUnit <> cValue Then
                cUnit = cValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property FeePayType() As Integer

        Get
            Return lFeePayType
        End Get
        Set(ByVal lValue As Integer)
            If lFeePayType <> lValue Then
                lFeePayType = lValue
                Call ChangeObjStatus()
            End If
        End Set

    End Property

    ''' <summary>
    ''' With no argument, or any negative one, the current key is used: LoadFromDB() with lHBLFeeID
    ''' 7 reads row 7. If that key is also negative, nothing is read and the object is left
    ''' untouched.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lHBLFeeID
        End If
        If lKey < 0 Then
            Return false
        End If

        If LoadDataFromDB(lKey) Then
            lHBLFeeID = lKey
            ' A successful load leaves the object at SysUpdate, not SysLoad, so a following
            ' SaveToDB issues an UPDATE even when no property was changed.
            lObjStatus = SysObjStatusConstants.SysUpdate
            Return True
        Else
            ' A missing row or a read error wipes every field and resets the key to -1 and the
            ' status to SysNull, so a later save would insert.
            ClearData()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Produces an unsaved duplicate: the fields of the given row stay, but the key becomes -1 and
    ''' the status SysNull, so SaveToDB inserts a new row with the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        
        If lKey < 0 Then
            lKey = lHBLFeeID
        End If
        If lKey < 0 Then
            Return False
        End If
        
        ' The record is already loaded from this key, so no read is needed. As on the reload path,
        ' the key is dropped and the status set to SysNull, so the save inserts.
        If lKey = lHBLFeeID And lObjStatus = SysObjStatusConstants.SysLoad Then
            lHBLFeeID = -1
            lObjStatus = SysObjStatusConstants.SysNull
            Return True
        End If

        ' LoadFromDB already clears the object when the row cannot be read, so a failed copy
        ' leaves an empty object rather than the previous one.
        If LoadFromDB(lKey) Then
            lHBLFeeID = -1
            lObjStatus = SysObjStatusConstants.SysNull
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True without touching the database when the status is SysLoad. Exceptions from the
    ''' service are caught, and their text is kept in ErrorMessage.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty

        Try
            Select Case lObjStatus
                Case SysObjStatusConstants.SysNull
                    strSQL = GetInsertSQL()
                    ' The returned identity replaces lHBLFeeID even when it is not positive, so
                    ' after a failed insert the key holds that value.
                    lHBLFeeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lHBLFeeID > 0 Then
                        ' SysLoad after a write means the object matches its row. A second
                        ' SaveToDB call then does nothing until a setter changes a value.
                        lObjStatus = SysObjStatusConstants.SysLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If

                Case SysObjStatusConstants.SysUpdate
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                Case SysObjStatusConstants.SysLoad
                    SaveToDB = True
                ' Reached for SysDelete or any other status; nothing is written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select
        Catch objE As Exception

            strErrorMsg = objE.Message
            SaveToDB = False
        End Try
    End Function


    ''' <summary>
    ''' Resolves the key the same way LoadFromDB does and checks that the row exists before deleting
    ''' it.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty


        If lKey < 0 Then
            lKey = lHBLFeeID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Delete = False
        Else
            ' This read overwrites the object's fields with the target row's values but leaves
            ' lHBLFeeID and the status unchanged, even when lKey is not the current key.
            If Not LoadDataFromDB(lKey) Then
                strErrorMsg = "LoadDataFromDB错误!"
                Delete = False
            Else


                strSQL = "Delete From SvcHBLFee Where HBLFeeID= " & lKey

                Try
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' ClearData also sets SysNull and key -1, so the object is ready to be
                        ' filled and inserted as a new row.
                        lObjStatus = SysObjStatusConstants.SysNull
                        Call ClearData()
                        Return True
                    Else
                        strErrorMsg = "删除数据错误!"
                        Return False
                    End If
                Catch objE As Exception
                    strErrorMsg = objE.Message
                    Return False
                End Try
            End If
        End If
    End Function
    ''' <summary>
    ''' Fills every field except the key from the first returned row. Setting lHBLFeeID and the
    ''' status is left to the callers.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim strSQL As String =  "Select * From SvcHBLFee Where HBLFeeID= " &lKey
        Dim objTable As DataTable
         Try
            objTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)

		    ' A missing table and an empty result both count as not found and return False, with
		    ' the fields unchanged.
		    If objTable Is Nothing Then
                Return False
            End If
            If objTable.Rows.Count = 0 Then
				Return False
            End If
            ' SB_MyVal and SB_MyTrim convert the cell values. The private fields are written
            ' directly, so ChangeObjStatus does not run during a load.
            lOrderBillID = G_objService.SB_MyVal(objTable.Rows(0).Item("OrderBillID"))
            lHBillID = G_objService.SB_MyVal(objTable.Rows(0).Item("HBillID"))
            strFeeTypeNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("FeeTypeNo"))
            strFeeTypeName = G_objService.SB_MyTrim(objTable.Rows(0).Item("FeeTypeName"))
            cFeeAmount = G_objService.SB_MyVal(objTable.Rows(0).Item("FeeAmount"))
            lCurrencyType = G_objService.SB_MyVal(objTable.Rows(0).Item("CurrencyType"))
            lUnitType = G_objService.SB_MyVal(objTable.Rows(0).Item("UnitType"))
            lPerType = G_objService.SB_MyVal(objTable.Rows(0).Item("PerType"))
            cUnitPrice = G_objService.SB_MyVal(objTable.Rows(0).Item("UnitPrice"))
            cUnit = G_objService.SB_MyVal(objTable.Rows(0).Item("Unit"))
            lFeePayType = G_objService.SB_MyVal(objTable.Rows(0).Item("FeePayType"))


            LoadDataFromDB = True
        Catch objE As Exception
            G_objService.Sys_WriteDebug("SvcHBLFee.LoadDataFromDB", objE.Message)
			 LoadDataFromDB = false
        End Try
    End Function

    ''' <summary>
    ''' Writes every column from the current fields. Strings are passed through SB_FormatSQLString
    ''' and quoted, and numbers are placed bare: OrderBillID 12, HBillID 5 and key 7 give "Update
    ''' SvcHBLFee Set OrderBillID =12,HBillID =5,... Where HBLFeeID =7".
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String = "Update SvcHBLFee Set "

        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "FeeTypeNo ='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & "FeeTypeName ='" & G_objService.SB_FormatSQLString(strFeeTypeName) & "',"
        strSQL = strSQL & "FeeAmount =" & cFeeAmount & ","
        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
        strSQL = strSQL & "UnitType =" & lUnitType & ","
        strSQL = strSQL & "PerType =" & lPerType & ","
        strSQL = strSQL & "UnitPrice =" & cUnitPrice & ","
        strSQL = strSQL & "Unit =" & cUnit & ","
        strSQL = strSQL & "FeePayType =" & lFeePayType & ""

        ' The WHERE clause uses lHBLFeeID, so the key must identify the row being saved.
        strSQL = strSQL & " Where HBLFeeID =" & lHBLFeeID

        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the Values list are built in the same order and must stay aligned when a
    ''' column is added. HBLFeeID is not written; SaveToDB takes the key from DB_GetInsertID
    ''' instead.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String = "Insert Into SvcHBLFee ("


        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "FeeTypeNo,"
        strSQL = strSQL & "FeeTypeName,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "PerType,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "Unit,"
        strSQL = strSQL & "FeePayType"


        strSQL = strSQL & ") Values("

        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        ' Only the two text columns are quoted and passed through SB_FormatSQLString. The numeric
        ' fields are concatenated as they are.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeName) & "',"
        strSQL = strSQL & cFeeAmount & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & lUnitType & ","
        strSQL = strSQL & lPerType & ","
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & cUnit & ","
        strSQL = strSQL & lFeePayType & ""

        strSQL = strSQL & ")"

        Return strSQL

    End Function


    ''' <summary>
    ''' Resets to the same state as a new object: status SysNull, the key and both bill IDs -1,
    ''' texts empty and amounts 0.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.SysNull
        lHBLFeeID  = -1
        lOrderBillID  = -1
        lHBillID  = -1
        strFeeTypeNo  = ""
        strFeeTypeName  = ""
        cFeeAmount  = 0
        lCurrencyType  = 0
        lUnitType  = 0
        lPerType  = 0
        cUnitPrice  = 0
        cUnit  = 0
        lFeePayType  = 0

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Called by the data setters after a real change, so a loaded object becomes SysUpdate and its
    ''' next save updates the row.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            ' SysNull stays SysNull, so an edited new object still inserts. SysUpdate is already
            ' marked, and SysDelete is left as it is.
            Case SysObjStatusConstants.SysNull, _
                SysObjStatusConstants.SysUpdate
            Case SysObjStatusConstants.SysLoad
                lObjStatus = SysObjStatusConstants.SysUpdate
            Case SysObjStatusConstants.SysDelete
        End Select
    End Sub
End Class
