' Maps one row of the SvcOrderCustomDoc table onto fields with change-tracking properties, and
' loads, copies, saves and deletes that row through G_objService, which SetService assigns.
' lObjStatus drives the data path: ClearData and the constructor start at Newly_Added, so SaveToDB
' inserts the row; LoadFromDB sets LoadFromDB, so SaveToDB updates it; a successful save sets
' SavedToDB, and any real property change moves it back to LoadFromDB through ChangeObjStatus.
' SetService must succeed before any database method runs. Option Strict Off lets ClearData put
' date strings into Date fields and lets the SB_MyVal results be stored in Integer and Decimal
' fields without casts.
Option Strict Off
Imports CalvoBex

Public Class SvcOrderCustomDoc
    Inherits CalvoBex.SysBaseCargo


    ''' <summary>
    ''' Chooses what SaveToDB does: an INSERT, an UPDATE, nothing, or an error. LoadFromDB,
    ''' CopyFromDB, SaveToDB, Delete, ClearData and ChangeObjStatus all write it.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Holds the text of the last failure from SaveToDB or Delete. A later successful call does not
    ''' reset it, so read it only right after a call returns False.
    ''' </summary>
    Private strErrorMsg As String


    ''' <summary>
    ''' Key of the table row; -1 means no row yet. It goes into the UPDATE and DELETE WHERE clauses
    ''' and is never written by the INSERT.
    ''' </summary>
    Private lOrderCustomDocID As Integer

    ''' <summary>
    ''' ClearData sets this to -1, not 0, so an unlinked document shows as -1 in both the INSERT and
    ''' the UPDATE.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private strCustomDocNo As String
    Private strCustomDocCode As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    ''' <summary>
    ''' Like the other Flag fields it is a plain Integer that defaults to 0 in ClearData; only that
    ''' default appears here.
    ''' </summary>
    Private lCommitFlag As Integer
    ''' <summary>
    ''' Like every Date field here it defaults to 1900-01-01 in ClearData, and the SQL builders
    ''' write that value out as '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtCommitDate As Date
    Private strCommitPersonNo As String
    Private lReturnFlag As Integer
    Private dtReturnDate As Date
    Private strReturnPersonNo As String
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private strDocCompanyNo As String
    Private strCustomDocNote As String
    Private lGrantFlag As Integer
    Private dtGrantDate As Date
    Private strGrantPersonNo As String
    Private lDocStatus As Integer
    ''' <summary>
    ''' Defaults to -1 in ClearData, like the other ID fields, while DocStatus and the Flag fields
    ''' default to 0.
    ''' </summary>
    Private lExpressID As Integer
    Private strExpressCode As String
    Private strExpressCorp As String
    Private strDocCompanyName As String
    Private strDoc1Note As String
    Private strDoc2Note As String
    Private strExpressCorpNo As String
    Private dtExpressSendDate As Date
    Private strPOSONO As String
    Private strUNO As String
    ''' <summary>
    ''' Declared Decimal despite its l prefix, like TaxDuty, consumption and Specialtariff. All four
    ''' are written into the SQL without quotes and default to 0.
    ''' </summary>
    Private lTariff As Decimal
    Private lTaxDuty As Decimal
    Private strCusDocNumber As String
    Private lconsumption As Decimal
    Private lSpecialtariff As Decimal

    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a new object starts with ID -1 and status
    ''' Newly_Added; its first SaveToDB therefore inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when DB_IsConnect reports a live connection. On False the previous
    ''' G_objService stays in place, so the caller must check the result before loading or saving.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If (objSvc.DB_IsConnect() = True) Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

#Region "属性"

    ''' <summary>
    ''' The setter writes the status directly and does not go through ChangeObjStatus, so a caller
    ''' can force a later SaveToDB to insert, update or skip.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = value Then Return
            lObjStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Reports strErrorMsg as it stands. LoadDataFromDB logs its own exceptions through
    ''' Sys_WriteDebug instead of setting this text.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Unlike the other setters this one neither compares the value nor calls ChangeObjStatus.
    ''' Changing the ID alone leaves the status as it is, but the next UPDATE or DELETE then targets
    ''' the new key.
    ''' </summary>
    Public Property OrderCustomDocID() As Integer
        Get
            Return lOrderCustomDocID
        End Get
        Set(ByVal value As Integer)
            lOrderCustomDocID = value
        End Set
    End Property
    ''' <summary>
    ''' Each setter from here on follows one pattern. An equal value returns early and leaves the
    ''' status alone. A different value is stored and then ChangeObjStatus runs. Example: after a
    ''' save the status is SavedToDB; setting OrderBillID from 5 to 6 moves it to LoadFromDB, so the
    ''' next SaveToDB runs an UPDATE, while setting 5 again would leave SavedToDB and the save would
    ''' do nothing.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            If lOrderBillID = value Then Return
            lOrderBillID = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal value As Integer)
            If lHBillID = value Then Return
            lHBillID = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CustomDocNo() As String
        Get
            Return strCustomDocNo
        End Get
        Set(ByVal value As String)
            ' VB string "=" treats Nothing and "" as equal. Assigning Nothing to a field that
            ' holds "" therefore returns here, and the field keeps "".
            If strCustomDocNo = value Then Return
            strCustomDocNo = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CustomDocCode() As String
        Get
            Return strCustomDocCode
        End Get
        Set(ByVal value As String)
            If strCustomDocCode = value Then Return
            strCustomDocCode = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            ' Date values are compared whole, including the time part, so a value that differs
            ' only in seconds still counts as a change.
            If dtMakingDate = value Then Return
            dtMakingDate = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo = value Then Return
            strMakingPersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal value As Date)
            If dtLatestDate = value Then Return
            dtLatestDate = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal value As String)
            If strLatestPersonNo = value Then Return
            strLatestPersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CommitFlag() As Integer
        Get
            Return lCommitFlag
        End Get
        Set(ByVal value As Integer)
            If lCommitFlag = value Then Return
            lCommitFlag = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CommitDate() As Date
        Get
            Return dtCommitDate
        End Get
        Set(ByVal value As Date)
            If dtCommitDate = value Then Return
            dtCommitDate = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CommitPersonNo() As String
        Get
            Return strCommitPersonNo
        End Get
        Set(ByVal value As String)
            If strCommitPersonNo = value Then Return
            strCommitPersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ReturnFlag() As Integer
        Get
            Return lReturnFlag
        End Get
        Set(ByVal value As Integer)
            If lReturnFlag = value Then Return
            lReturnFlag = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ReturnDate() As Date
        Get
            Return dtReturnDate
        End Get
        Set(ByVal value As Date)
            If dtReturnDate = value Then Return
            dtReturnDate = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ReturnPersonNo() As String
        Get
            Return strReturnPersonNo
        End Get
        Set(ByVal value As String)
            If strReturnPersonNo = value Then Return
            strReturnPersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal value As Integer)
            If lOverFlag = value Then Return
            lOverFlag = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal value As Date)
            If dtOverDate = value Then Return
            dtOverDate = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal value As String)
            If strOverPersonNo = value Then Return
            strOverPersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property DocCompanyNo() As String
        Get
            Return strDocCompanyNo
        End Get
        Set(ByVal value As String)
            If strDocCompanyNo = value Then Return
            strDocCompanyNo = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CustomDocNote() As String
        Get
            Return strCustomDocNote
        End Get
        Set(ByVal value As String)
            If strCustomDocNote = value Then Return
            strCustomDocNote = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property GrantFlag() As Integer
        Get
            Return lGrantFlag
        End Get
        Set(ByVal value As Integer)
            If lGrantFlag = value Then Return
            lGrantFlag = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property GrantDate() As Date
        Get
            Return dtGrantDate
        End Get
        Set(ByVal value As Date)
            If dtGrantDate = value Then Return
            dtGrantDate = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property GrantPersonNo() As String
        Get
            Return strGrantPersonNo
        End Get
        Set(ByVal value As String)
            If strGrantPersonNo = value Then Return
            strGrantPersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property DocStatus() As Integer
        Get
            Return lDocStatus
        End Get
        Set(ByVal value As Integer)
            If lDocStatus = value Then Return
            lDocStatus = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ExpressID() As Integer
        Get
            Return lExpressID
        End Get
        Set(ByVal value As Integer)
            If lExpressID = value Then Return
            lExpressID = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ExpressCode() As String
        Get
            Return strExpressCode
        End Get
        Set(ByVal value As String)
            If strExpressCode = value Then Return
            strExpressCode = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ExpressCorp() As String
        Get
            Return strExpressCorp
        End Get
        Set(ByVal value As String)
            If strExpressCorp = value Then Return
            strExpressCorp = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property DocCompanyName() As String
        Get
            Return strDocCompanyName
        End Get
        Set(ByVal value As String)
            If strDocCompanyName = value Then Return
            strDocCompanyName = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Doc1Note() As String
        Get
            Return strDoc1Note
        End Get
        Set(ByVal value As String)
            If strDoc1Note = value Then Return
            strDoc1Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Doc2Note() As String
        Get
            Return strDoc2Note
        End Get
        Set(ByVal value As String)
            If strDoc2Note = value Then Return
            strDoc2Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ExpressCorpNo() As String
        Get
            Return strExpressCorpNo
        End Get
        Set(ByVal value As String)
            If strExpressCorpNo = value Then Return
            strExpressCorpNo = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ExpressSendDate() As Date
        Get
            Return dtExpressSendDate
        End Get
        Set(ByVal value As Date)
            If dtExpressSendDate = value Then Return
            dtExpressSendDate = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property POSONO() As String
        Get
            Return strPOSONO
        End Get
        Set(ByVal value As String)
            If strPOSONO = value Then Return
            strPOSONO = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property UNO() As String
        Get
            Return strUNO
        End Get
        Set(ByVal value As String)
            If strUNO = value Then Return
            strUNO = value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' A Decimal compare: 1.0 and 1.00 are equal, so assigning one over the other does not mark the
    ''' object changed.
    ''' </summary>
    Public Property Tariff() As Decimal
        Get
            Return lTariff
        End Get
        Set(ByVal value As Decimal)
            If lTariff = value Then Return
            lTariff = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property TaxDuty() As Decimal
        Get
            Return lTaxDuty
        End Get
        Set(ByVal value As Decimal)
            If lTaxDuty = value Then Return
            lTaxDuty = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CusDocNumber() As String
        Get
            Return strCusDocNumber
        End Get
        Set(ByVal value As String)
            If strCusDocNumber = value Then Return
            strCusDocNumber = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Specialtariff() As Decimal
        Get
            Return lSpecialtariff
        End Get
        Set(ByVal value As Decimal)
            If lSpecialtariff = value Then Return
            lSpecialtariff = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property consumption() As Decimal
        Get
            Return lconsumption
        End Get
        Set(ByVal value As Decimal)
            If lconsumption = value Then Return
            lconsumption = value
            ChangeObjStatus()
        End Set
    End Property

#End Region
#Region "数据操作"

    ''' <summary>
    ''' A negative lKey, which is also the default, means reload the current ID. A new object with
    ''' ID -1 therefore returns False without touching the database, while a key of 0 is passed
    ''' through to the query.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderCustomDocID
        If lKey < 0 Then Return False

        ' On success the status becomes LoadFromDB, not SavedToDB, so the next SaveToDB sends an
        ' UPDATE even if nothing was changed.
        If LoadDataFromDB(lKey) = True Then
            lOrderCustomDocID = lKey
            lObjStatus = SysConst.SysObjStatusConstants.LoadFromDB
            Return True
        Else
            ' LoadDataFromDB may have set some fields before it failed on a column. ClearData
            ' wipes those partial values and also resets the ID to -1 and the status to
            ' Newly_Added, so a failed load leaves a blank new object.
            ClearData(False)
            Return False
        End If

    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderCustomDocID
        If lKey < 0 Then Return False

        ' With the same key and an already saved object, the in-memory values are kept and not
        ' reloaded. The ID is cleared and the status flips, so the next SaveToDB inserts them as a new row.
        If lKey = lOrderCustomDocID And lObjStatus = SysConst.SysObjStatusConstants.SavedToDB Then
            lOrderCustomDocID = -1
            lObjStatus = SysConst.SysObjStatusConstants.Newly_Added
            Return True
        End If

        ' Loads the row and then detaches it. Example: CopyFromDB(12) fills the fields from row
        ' 12, sets the ID to -1 and the status to Newly_Added, and the next SaveToDB inserts a
        ' second row and stores the key it gets back. If the load fails, LoadFromDB has already
        ' cleared the object.
        If LoadFromDB(lKey) = True Then
            lOrderCustomDocID = -1
            lObjStatus = SysConst.SysObjStatusConstants.Newly_Added
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Needs G_objService set through SetService. Every status not handled below, such as Deleted,
    ''' fails with an error message instead of touching the database.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.Newly_Added
                    strSQL = GetInsertSQL()
                    ' The returned value is stored in the ID even when it is not positive. The
                    ' status then stays Newly_Added, so calling SaveToDB again runs another
                    ' INSERT.
                    lOrderCustomDocID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderCustomDocID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SavedToDB
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case SysConst.SysObjStatusConstants.LoadFromDB
                    ' GetUpdateSQL writes every column from the current fields and uses
                    ' lOrderCustomDocID in the WHERE clause, so the ID must still be the one that
                    ' was loaded.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.SavedToDB
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' Nothing has changed since the last save, because any effective setter call would
                ' have moved the status to LoadFromDB. Return success without a database call.
                Case SysConst.SysObjStatusConstants.SavedToDB
                    Return True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            strErrorMsg = ex.Message
        End Try
        Return False
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        ' Same key rule as LoadFromDB: a negative argument means the current ID, and a
        ' still-negative key stops with an error message before any SQL runs.
        If lKey < 0 Then lKey = lOrderCustomDocID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' The row is read first, so a key with no row fails here instead of running a DELETE that
        ' removes nothing. The read also overwrites the in-memory fields with that row's values,
        ' but it does not change the ID or the status.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The key is an Integer that is concatenated straight into the statement, so no quoting or
        ' escaping is involved.
        strSQL = "Delete From SvcOrderCustomDoc Where OrderCustomDocID= " & lKey

        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' After the row is gone the object is reset to a blank new record (ID -1,
                ' defaults, Newly_Added), so a later SaveToDB would insert defaults rather than
                ' update the deleted key.
                lObjStatus = SysConst.SysObjStatusConstants.Newly_Added
                ClearData(False)
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Fills every field except the key from the first row returned for lKey. It leaves the ID and
    ''' the status to its callers: LoadFromDB sets both, and Delete sets neither.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objData As DataTable
        Try
            objData = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderCustomDoc Where OrderCustomDocID= " & lKey, False)

            ' A null table or zero rows returns False before any field is touched, so the object
            ' keeps its previous values.
            If objData Is Nothing Then Return False
            If objData.Rows.Count = 0 Then Return False

            ' Fields are set one column at a time. If a column is missing or a conversion throws,
            ' the fields before it already hold new values, which is why LoadFromDB calls
            ' ClearData on failure.
            lOrderBillID = G_objService.SB_MyVal(objData.Rows(0).Item("OrderBillID"))
            lHBillID = G_objService.SB_MyVal(objData.Rows(0).Item("HBillID"))
            strCustomDocNo = G_objService.SB_MyTrim(objData.Rows(0).Item("CustomDocNo"))
            strCustomDocCode = G_objService.SB_MyTrim(objData.Rows(0).Item("CustomDocCode"))
            dtMakingDate = G_objService.DB_MyDate(objData.Rows(0).Item("MakingDate"))
            strMakingPersonNo = G_objService.SB_MyTrim(objData.Rows(0).Item("MakingPersonNo"))
            dtLatestDate = G_objService.DB_MyDate(objData.Rows(0).Item("LatestDate"))
            strLatestPersonNo = G_objService.SB_MyTrim(objData.Rows(0).Item("LatestPersonNo"))
            lCommitFlag = G_objService.SB_MyVal(objData.Rows(0).Item("CommitFlag"))
            dtCommitDate = G_objService.DB_MyDate(objData.Rows(0).Item("CommitDate"))
            strCommitPersonNo = G_objService.SB_MyTrim(objData.Rows(0).Item("CommitPersonNo"))
            lReturnFlag = G_objService.SB_MyVal(objData.Rows(0).Item("ReturnFlag"))
            dtReturnDate = G_objService.DB_MyDate(objData.Rows(0).Item("ReturnDate"))
            strReturnPersonNo = G_objService.SB_MyTrim(objData.Rows(0).Item("ReturnPersonNo"))
            lOverFlag = G_objService.SB_MyVal(objData.Rows(0).Item("OverFlag"))
            dtOverDate = G_objService.DB_MyDate(objData.Rows(0).Item("OverDate"))
            strOverPersonNo = G_objService.SB_MyTrim(objData.Rows(0).Item("OverPersonNo"))
            strDocCompanyNo = G_objService.SB_MyTrim(objData.Rows(0).Item("DocCompanyNo"))
            strCustomDocNote = G_objService.SB_MyTrim(objData.Rows(0).Item("CustomDocNote"))
            lGrantFlag = G_objService.SB_MyVal(objData.Rows(0).Item("GrantFlag"))
            dtGrantDate = G_objService.DB_MyDate(objData.Rows(0).Item("GrantDate"))
            strGrantPersonNo = G_objService.SB_MyTrim(objData.Rows(0).Item("GrantPersonNo"))
            lDocStatus = G_objService.SB_MyVal(objData.Rows(0).Item("DocStatus"))
            lExpressID = G_objService.SB_MyVal(objData.Rows(0).Item("ExpressID"))
            strExpressCode = G_objService.SB_MyTrim(objData.Rows(0).Item("ExpressCode"))
            strExpressCorp = G_objService.SB_MyTrim(objData.Rows(0).Item("ExpressCorp"))
            strDocCompanyName = G_objService.SB_MyTrim(objData.Rows(0).Item("DocCompanyName"))
            strDoc1Note = G_objService.SB_MyTrim(objData.Rows(0).Item("Doc1Note"))
            strDoc2Note = G_objService.SB_MyTrim(objData.Rows(0).Item("Doc2Note"))
            strExpressCorpNo = G_objService.SB_MyTrim(objData.Rows(0).Item("ExpressCorpNo"))
            dtExpressSendDate = G_objService.DB_MyDate(objData.Rows(0).Item("ExpressSendDate"))
            strPOSONO = G_objService.SB_MyTrim(objData.Rows(0).Item("POSONO"))
            strUNO = G_objService.SB_MyTrim(objData.Rows(0).Item("UNO"))
            ' SB_MyVal is also used for the four Decimal fields. Option Strict Off converts its
            ' result to Decimal on assignment.
            lTariff = G_objService.SB_MyVal(objData.Rows(0).Item("Tariff"))
            lTaxDuty = G_objService.SB_MyVal(objData.Rows(0).Item("TaxDuty"))
            strCusDocNumber = G_objService.SB_MyTrim(objData.Rows(0).Item("CusDocNumber"))
            lconsumption = G_objService.SB_MyVal(objData.Rows(0).Item("consumption"))
            lSpecialtariff = G_objService.SB_MyVal(objData.Rows(0).Item("Specialtariff"))

            Return True
        Catch ex As Exception
            ' Exceptions are only logged through Sys_WriteDebug with the method name. The caller
            ' sees just False, and strErrorMsg is not set.
            G_objService.Sys_WriteDebug("SvcOrderCustomDoc.LoadDataFromDB", ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Builds one UPDATE that sets every column from the fields, not only the changed ones. Strings
    ''' go through SB_FormatSQLString and then single quotes, dates use Format with "yyyy-MM-dd
    ''' HH:mm:ss" in quotes, and numbers are added as they are. Example: a cleared MakingDate
    ''' becomes MakingDate ='1900-01-01 00:00:00', and OrderBillID 5 becomes OrderBillID =5.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String = "Update SvcOrderCustomDoc Set "
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "CustomDocNo ='" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strSQL = strSQL & "CustomDocCode ='" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "CommitFlag =" & lCommitFlag & ","
        strSQL = strSQL & "CommitDate ='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CommitPersonNo ='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & "ReturnFlag =" & lReturnFlag & ","
        strSQL = strSQL & "ReturnDate ='" & Format(dtReturnDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReturnPersonNo ='" & G_objService.SB_FormatSQLString(strReturnPersonNo) & "',"
        strSQL = strSQL & "OverFlag =" & lOverFlag & ","
        strSQL = strSQL & "OverDate ='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo ='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "DocCompanyNo ='" & G_objService.SB_FormatSQLString(strDocCompanyNo) & "',"
        strSQL = strSQL & "CustomDocNote ='" & G_objService.SB_FormatSQLString(strCustomDocNote) & "',"
        strSQL = strSQL & "GrantFlag =" & lGrantFlag & ","
        strSQL = strSQL & "GrantDate ='" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "GrantPersonNo ='" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"
        strSQL = strSQL & "DocStatus =" & lDocStatus & ","
        strSQL = strSQL & "ExpressID =" & lExpressID & ","
        strSQL = strSQL & "ExpressCode ='" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
        strSQL = strSQL & "ExpressCorp ='" & G_objService.SB_FormatSQLString(strExpressCorp) & "',"
        strSQL = strSQL & "DocCompanyName ='" & G_objService.SB_FormatSQLString(strDocCompanyName) & "',"
        strSQL = strSQL & "Doc1Note ='" & G_objService.SB_FormatSQLString(strDoc1Note) & "',"
        strSQL = strSQL & "Doc2Note ='" & G_objService.SB_FormatSQLString(strDoc2Note) & "',"
        strSQL = strSQL & "ExpressCorpNo ='" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        strSQL = strSQL & "ExpressSendDate ='" & Format(dtExpressSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "POSONO ='" & G_objService.SB_FormatSQLString(strPOSONO) & "',"
        strSQL = strSQL & "UNO ='" & G_objService.SB_FormatSQLString(strUNO) & "',"
        strSQL = strSQL & "Tariff =" & lTariff & ","
        strSQL = strSQL & "TaxDuty =" & lTaxDuty & ","
        strSQL = strSQL & "CusDocNumber='" & G_objService.SB_FormatSQLString(strCusDocNumber) & "',"
        strSQL = strSQL & "consumption =" & lconsumption & ","
        ' The last assignment has no trailing comma, and the WHERE text starts with a space, so
        ' the pieces join into valid SQL. A new column added after this line must move the comma.
        strSQL = strSQL & "Specialtariff =" & lSpecialtariff & ""
        strSQL = strSQL & " Where OrderCustomDocID =" & lOrderCustomDocID
        Return strSQL
    End Function
    ''' <summary>
    ''' The column list and the VALUES list are built in the same order, one line each, and must
    ''' stay aligned: adding a field means one line in each list at the same position, plus matching
    ''' lines in GetUpdateSQL, LoadDataFromDB, ClearData and a property. The key column is not
    ''' listed; SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String = "Insert Into SvcOrderCustomDoc ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "CustomDocNo,"
        strSQL = strSQL & "CustomDocCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "CommitPersonNo,"
        strSQL = strSQL & "ReturnFlag,"
        strSQL = strSQL & "ReturnDate,"
        strSQL = strSQL & "ReturnPersonNo,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "DocCompanyNo,"
        strSQL = strSQL & "CustomDocNote,"
        strSQL = strSQL & "GrantFlag,"
        strSQL = strSQL & "GrantDate,"
        strSQL = strSQL & "GrantPersonNo,"
        strSQL = strSQL & "DocStatus,"
        strSQL = strSQL & "ExpressID,"
        strSQL = strSQL & "ExpressCode,"
        strSQL = strSQL & "ExpressCorp,"
        strSQL = strSQL & "DocCompanyName,"
        strSQL = strSQL & "Doc1Note,"
        strSQL = strSQL & "Doc2Note,"
        strSQL = strSQL & "ExpressCorpNo,"
        strSQL = strSQL & "ExpressSendDate,"
        strSQL = strSQL & "POSONO,"
        strSQL = strSQL & "UNO,"
        strSQL = strSQL & "Tariff,"
        strSQL = strSQL & "TaxDuty,"
        strSQL = strSQL & "CusDocNumber,"
        strSQL = strSQL & "consumption,"
        strSQL = strSQL & "Specialtariff"
        ' The values below follow the column order above and use the same quoting rules as
        ' GetUpdateSQL: quoted and formatted strings, quoted formatted dates, bare numbers.
        strSQL = strSQL & ") Values("

        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & lCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & lReturnFlag & ","
        strSQL = strSQL & "'" & Format(dtReturnDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReturnPersonNo) & "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocNote) & "',"
        strSQL = strSQL & lGrantFlag & ","
        strSQL = strSQL & "'" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"
        strSQL = strSQL & lDocStatus & ","
        strSQL = strSQL & lExpressID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressCorp) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocCompanyName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDoc1Note) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDoc2Note) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        strSQL = strSQL & "'" & Format(dtExpressSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPOSONO) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNO) & "',"
        strSQL = strSQL & lTariff & ","
        strSQL = strSQL & lTaxDuty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusDocNumber) & "',"
        strSQL = strSQL & lconsumption & ","
        ' Like the last column name, the last value has no trailing comma before the closing
        ' parenthesis.
        strSQL = strSQL & lSpecialtariff & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function


#End Region

    ''' <summary>
    ''' Resets every field to its default: -1 for the key, bill and express IDs, 0 for flags,
    ''' DocStatus and the Decimals, "" for strings, and 1900-01-01 for dates. It also sets the
    ''' status to Newly_Added. Calling it on a loaded object therefore makes the next SaveToDB
    ''' insert a row of defaults instead of updating.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.Newly_Added
        lOrderCustomDocID = -1
        lOrderBillID = -1
        lHBillID = -1
        strCustomDocNo = ""
        strCustomDocCode = ""
        ' A string is assigned to a Date field, which Option Strict Off allows. "1900-01-01"
        ' converts to midnight of that day and stands for an empty date throughout this class.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lCommitFlag = 0
        dtCommitDate = "1900-01-01"
        strCommitPersonNo = ""
        lReturnFlag = 0
        dtReturnDate = "1900-01-01"
        strReturnPersonNo = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        strDocCompanyNo = ""
        strCustomDocNote = ""
        lGrantFlag = 0
        dtGrantDate = "1900-01-01"
        strGrantPersonNo = ""
        lDocStatus = 0
        lExpressID = -1
        strExpressCode = ""
        strExpressCorp = ""
        strDocCompanyName = ""
        strDoc1Note = ""
        strDoc2Note = ""
        strExpressCorpNo = ""
        dtExpressSendDate = "1900-01-01"
        strPOSONO = ""
        strUNO = ""
        lTariff = 0
        lTaxDuty = 0
        strCusDocNumber = ""
        lSpecialtariff = 0
        lconsumption = 0

    End Sub
    ''' <summary>
    ''' The constructor calls this so that a new object gets the same defaults as a cleared one.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only SavedToDB changes, and it moves back to LoadFromDB so the next save sends an UPDATE. A
    ''' Newly_Added object stays new, so edits before its first save still produce an INSERT, and
    ''' Deleted stays Deleted, so SaveToDB keeps rejecting it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.Newly_Added
                'dont change
            Case SysConst.SysObjStatusConstants.LoadFromDB
                'dont change
            Case SysConst.SysObjStatusConstants.SavedToDB
                lObjStatus = SysConst.SysObjStatusConstants.LoadFromDB
            Case SysConst.SysObjStatusConstants.Deleted
                'dont change
        End Select
    End Sub

End Class
