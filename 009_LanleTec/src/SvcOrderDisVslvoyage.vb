' Maps one row of the SvcOrderDisVslvoyage table onto an object with one property per column, and
' loads, inserts, updates and deletes that row through the inherited G_objService. SetService must
' be given a connected service before any database call, because every SQL call goes through
' G_objService. The status field decides what SaveToDB does: sosDefaultNew inserts, sosData
' updates and sosNew sends nothing. Property setters move a loaded or saved object from sosNew to
' sosData, so only real edits reach the database. LoadFromDB, CopyFromDB, Delete and ClearData
' each reset the key and status so that the next save does the right thing.
Option Strict On

Imports ADODB

''' <summary>
''' G_objService is not declared here, so it comes from CalvoBex.SysBaseCargo; each method in this
''' class uses it without checking it for Nothing.
''' </summary>
Public Class SvcOrderDisVslvoyage
    Inherits CalvoBex.SysBaseCargo

    '定义内部私有变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Holds only the message from the last failed call; successful calls leave it as it was, so
    ''' read it only after a False result.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the stored row, or -1 when the object holds no stored row; the insert SQL leaves it
    ''' out and SaveToDB fills it from the database.
    ''' </summary>
    Private lOrderDisVslvoyageID As Integer
    Private strDischargePortNo As String
    Private strDischargePortName As String
    Private strDischargeAgentNo As String
    Private dtDisArriveDate As Date
    Private dtDisShippingDate As Date
    Private strDisVessleName As String
    Private strDisVoyage As String
    Private dtDesArriveDate As Date
    Private dtDesCanGetDate As Date
    Private dtDesReleaseDate As Date
    Private lDesReleaseFlag As Integer
    Private strDesFeeNote As String
    Private strDisVslNote As String
    Private strDisCarrierNo As String


    Sub New()
        ' Starts as a cleared object in sosDefaultNew with key -1, so saving a fresh object
        ' inserts.
        SetDefaultNew()
    End Sub

    '服务对象赋值函数
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '定义属性
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writes the status directly without ChangeObjStatus, so callers can force any state,
            ' including ones SaveToDB rejects.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the column properties, this setter does not call ChangeObjStatus, so changing the key
    ''' alone does not cause an update on save.
    ''' </summary>
    Public Property OrderDisVslvoyageID() As Integer
        Get
            Return lOrderDisVslvoyageID
        End Get
        Set(ByVal value As Integer)
            lOrderDisVslvoyageID = value
        End Set
    End Property

    Public Property DischargePortNo() As String
        Get
            Return strDischargePortNo
        End Get
        Set(ByVal value As String)
            ' In VB, Nothing and an empty string compare equal here, so replacing one with the
            ' other does not mark the object as changed.
            If strDischargePortNo <> value Then
                strDischargePortNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargePortName() As String
        Get
            Return strDischargePortName
        End Get
        Set(ByVal value As String)
            If strDischargePortName <> value Then
                strDischargePortName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargeAgentNo() As String
        Get
            Return strDischargeAgentNo
        End Get
        Set(ByVal value As String)
            If strDischargeAgentNo <> value Then
                strDischargeAgentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisArriveDate() As Date
        Get
            Return dtDisArriveDate
        End Get
        Set(ByVal value As Date)
            If dtDisArriveDate <> value Then
                dtDisArriveDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisShippingDate() As Date
        Get
            Return dtDisShippingDate
        End Get
        Set(ByVal value As Date)
            If dtDisShippingDate <> value Then
                dtDisShippingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisVessleName() As String
        Get
            Return strDisVessleName
        End Get
        Set(ByVal value As String)
            If strDisVessleName <> value Then
                strDisVessleName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisVoyage() As String
        Get
            Return strDisVoyage
        End Get
        Set(ByVal value As String)
            If strDisVoyage <> value Then
                strDisVoyage = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesArriveDate() As Date
        Get
            Return dtDesArriveDate
        End Get
        Set(ByVal value As Date)
            If dtDesArriveDate <> value Then
                dtDesArriveDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesCanGetDate() As Date
        Get
            Return dtDesCanGetDate
        End Get
        Set(ByVal value As Date)
            If dtDesCanGetDate <> value Then
                dtDesCanGetDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesReleaseDate() As Date
        Get
            Return dtDesReleaseDate
        End Get
        Set(ByVal value As Date)
            If dtDesReleaseDate <> value Then
                dtDesReleaseDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesReleaseFlag() As Integer
        Get
            Return lDesReleaseFlag
        End Get
        Set(ByVal value As Integer)
            If lDesReleaseFlag <> value Then
                lDesReleaseFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesFeeNote() As String
        Get
            Return strDesFeeNote
        End Get
        Set(ByVal value As String)
            If strDesFeeNote <> value Then
                strDesFeeNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisVslNote() As String
        Get
            Return strDisVslNote
        End Get
        Set(ByVal value As String)
            If strDisVslNote <> value Then
                strDisVslNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisCarrierNo() As String
        Get
            Return strDisCarrierNo
        End Get
        Set(ByVal value As String)
            If strDisCarrierNo <> value Then
                strDisCarrierNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loads the row for lKey into this object. Omitting the key or passing a negative one reloads
    ''' the current key, so with key 42 a call with no argument rereads row 42.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lOrderDisVslvoyageID
        ' A cleared object still has key -1 at this point, so it fails here without querying.
        If lKey < 0 Then Return False

        If LoadDataFromDB(lKey) = True Then
            ' The key is stored only after the fields load, so a failed load never leaves this
            ' object pointing at a row it does not hold.
            lOrderDisVslvoyageID = lKey
            ' A freshly loaded record is put in sosNew, so saving it sends no SQL until a setter
            ' has run.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNew
            Return True
        Else
            ' LoadDataFromDB may fail partway through the field assignments, so the whole object
            ' is reset to a cleared sosDefaultNew state instead of keeping mixed values.
            ClearData(False)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved duplicate of row lKey by loading it and then detaching it
    ''' (key -1, sosDefaultNew), so the next SaveToDB inserts a new row with the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderDisVslvoyageID
        If lKey < 0 Then Return False

        '如果当前仅仅新增了数据，没有保存，则要复制一笔新增数据是不允许的
        If lKey = lOrderDisVslvoyageID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNew Then
            lOrderDisVslvoyageID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosDefaultNew
            Return True
        End If

        ' If the load fails, LoadFromDB has already cleared the object, so a False result leaves
        ' it in a cleared state.
        If LoadFromDB(lKey) = True Then
            lOrderDisVslvoyageID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosDefaultNew
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty

        Try
            ' Each branch sets the status to sosNew on success, so a second SaveToDB with no edits
            ' in between returns True without touching the database.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sosDefaultNew
                    strSQL = GetInsertSQL()
                    ' The new key comes back from the insert call; any value of 0 or less is
                    ' treated as failure, the status stays sosDefaultNew, and the key keeps that
                    ' returned value.
                    lOrderDisVslvoyageID = G_objService.DB_GetInsertID(strSQL, False)

                    If lOrderDisVslvoyageID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNew
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sosData
                    ' The update's Where clause uses the current key, so this branch relies on the
                    ' key still being the one the row was loaded or inserted under.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNew
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sosNew
                    Return True

                ' Reached for sosChanged or any status forced through ObjStatus, since nothing in
                ' this class handles those for saving.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select

        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes row lKey, or the current row when no key or a negative key is given, and reports
    ''' failure when neither is available.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty

        If lKey < 0 Then lKey = lOrderDisVslvoyageID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' This check only confirms that the stored row exists; it loads into a second object,
        ' so this object's fields are left untouched.
        Dim objChk As New SvcOrderDisVslvoyage
        objChk.SetService(G_objService)
        ' A missing row or a failed read both end the delete here, before any Delete SQL is built.
        If Not objChk.LoadFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        strSQL = "Delete From SvcOrderDisVslvoyage Where OrderDisVslvoyageID= " & lKey

        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Only when the deleted row is the one this object holds is the object cleared;
                ' deleting another key leaves this object as it was.
                If lKey = lOrderDisVslvoyageID Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosDefaultNew
                    ClearData(False)
                End If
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
    ''' Fills the column fields from the first row returned for lKey. The key and status are left to
    ''' the caller, and the service helpers convert each column value.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim tblMain As DataTable

        Try
            tblMain = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderDisVslvoyage Where OrderDisVslvoyageID= " & lKey, False)

            ' Both a failed query and a key with no row give False here, so callers cannot tell
            ' these cases apart.
            If tblMain Is Nothing Then Return False
            If tblMain.Rows.Count = 0 Then Return False

            strDischargePortNo = G_objService.SB_MyTrim(tblMain.Rows(0)("DischargePortNo"))
            strDischargePortName = G_objService.SB_MyTrim(tblMain.Rows(0)("DischargePortName"))
            strDischargeAgentNo = G_objService.SB_MyTrim(tblMain.Rows(0)("DischargeAgentNo"))
            dtDisArriveDate = G_objService.DB_MyDate(tblMain.Rows(0)("DisArriveDate"))
            dtDisShippingDate = G_objService.DB_MyDate(tblMain.Rows(0)("DisShippingDate"))
            strDisVessleName = G_objService.SB_MyTrim(tblMain.Rows(0)("DisVessleName"))
            strDisVoyage = G_objService.SB_MyTrim(tblMain.Rows(0)("DisVoyage"))
            dtDesArriveDate = G_objService.DB_MyDate(tblMain.Rows(0)("DesArriveDate"))
            dtDesCanGetDate = G_objService.DB_MyDate(tblMain.Rows(0)("DesCanGetDate"))
            dtDesReleaseDate = G_objService.DB_MyDate(tblMain.Rows(0)("DesReleaseDate"))
            ' SB_MyVal is given the column value and its result is converted to Integer, so a
            ' stored value outside the Integer range raises here and ends in the Catch.
            lDesReleaseFlag = CInt(G_objService.SB_MyVal(tblMain.Rows(0)("DesReleaseFlag")))
            strDesFeeNote = G_objService.SB_MyTrim(tblMain.Rows(0)("DesFeeNote"))
            strDisVslNote = G_objService.SB_MyTrim(tblMain.Rows(0)("DisVslNote"))
            strDisCarrierNo = G_objService.SB_MyTrim(tblMain.Rows(0)("DisCarrierNo"))

            Return True

        Catch ex As Exception
            ' Errors are only logged, not stored in strErrorMsg, so ErrorMessage does not show
            ' load failures.
            G_objService.Sys_WriteDebug("SvcOrderDisVslvoyage.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    '获取更新数据的SQL语句
    Public Function GetUpdateSQL() As String
        ' Builds one Update that writes every column from the current fields, not only the edited
        ' ones.
        Dim strSQL As String = "Update SvcOrderDisVslvoyage Set "

        strSQL &= "DischargePortNo ='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL &= "DischargePortName ='" & G_objService.SB_FormatSQLString(strDischargePortName) & "',"
        strSQL &= "DischargeAgentNo ='" & G_objService.SB_FormatSQLString(strDischargeAgentNo) & "',"
        ' Dates are written as text with a four-digit year and a 24-hour clock, so 3:05 PM is sent
        ' as 15:05:00.
        strSQL &= "DisArriveDate ='" & Format(dtDisArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "DisShippingDate ='" & Format(dtDisShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "DisVessleName ='" & G_objService.SB_FormatSQLString(strDisVessleName) & "',"
        strSQL &= "DisVoyage ='" & G_objService.SB_FormatSQLString(strDisVoyage) & "',"
        strSQL &= "DesArriveDate ='" & Format(dtDesArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "DesCanGetDate ='" & Format(dtDesCanGetDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "DesReleaseDate ='" & Format(dtDesReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The flag is the only value sent without quotes, since it is an integer.
        strSQL &= "DesReleaseFlag =" & lDesReleaseFlag & ","
        strSQL &= "DesFeeNote ='" & G_objService.SB_FormatSQLString(strDesFeeNote) & "',"
        strSQL &= "DisVslNote ='" & G_objService.SB_FormatSQLString(strDisVslNote) & "',"
        strSQL &= "DisCarrierNo ='" & G_objService.SB_FormatSQLString(strDisCarrierNo) & "'"

        ' With key -1 this Where clause matches no row.
        strSQL &= " Where OrderDisVslvoyageID =" & lOrderDisVslvoyageID

        Return strSQL
    End Function

    '获取插入数据的SQL语句
    Public Function GetInsertSQL() As String
        ' The column list and the value list must keep the same 14 entries in the same order,
        ' because values are matched to columns by position.
        Dim strSQL As String = "Insert Into SvcOrderDisVslvoyage ("

        '字段列表
        strSQL &= "DischargePortNo,"
        strSQL &= "DischargePortName,"
        strSQL &= "DischargeAgentNo,"
        strSQL &= "DisArriveDate,"
        strSQL &= "DisShippingDate,"
        strSQL &= "DisVessleName,"
        strSQL &= "DisVoyage,"
        strSQL &= "DesArriveDate,"
        strSQL &= "DesCanGetDate,"
        strSQL &= "DesReleaseDate,"
        strSQL &= "DesReleaseFlag,"
        strSQL &= "DesFeeNote,"
        strSQL &= "DisVslNote,"
        strSQL &= "DisCarrierNo"

        '值列表
        strSQL &= ") Values("
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDischargePortName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDischargeAgentNo) & "',"
        strSQL &= "'" & Format(dtDisArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & Format(dtDisShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDisVessleName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDisVoyage) & "',"
        strSQL &= "'" & Format(dtDesArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & Format(dtDesCanGetDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & Format(dtDesReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' An unquoted integer, matching the DesReleaseFlag column in the list above.
        strSQL &= lDesReleaseFlag & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDesFeeNote) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDisVslNote) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDisCarrierNo) & "'"

        strSQL &= ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its cleared value and detaches the object (key -1, sosDefaultNew), so
    ''' the next SaveToDB inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosDefaultNew
        lOrderDisVslvoyageID = -1

        strDischargePortNo = ""
        strDischargePortName = ""
        strDischargeAgentNo = ""
        ' Each date field is cleared to this same fixed date rather than left at the default Date
        ' value.
        dtDisArriveDate = CDate("1900-01-01")
        dtDisShippingDate = CDate("1900-01-01")
        strDisVessleName = ""
        strDisVoyage = ""
        dtDesArriveDate = CDate("1900-01-01")
        dtDesCanGetDate = CDate("1900-01-01")
        dtDesReleaseDate = CDate("1900-01-01")
        lDesReleaseFlag = 0
        strDesFeeNote = ""
        strDisVslNote = ""
        strDisCarrierNo = ""

    End Sub

    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Called by every column setter after a real change. Only a loaded or saved object (sosNew)
    ''' becomes sosData, so an unsaved object stays sosDefaultNew and is still inserted.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sosDefaultNew

            Case CalvoBex.SysConst.SysObjStatusConstants.sosData

            Case CalvoBex.SysConst.SysObjStatusConstants.sosNew
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosData

            Case CalvoBex.SysConst.SysObjStatusConstants.sosChanged


        End Select
    End Sub
End Class
