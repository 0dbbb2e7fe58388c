' Holds one warehouse record from the MTWareHouse table and moves it to and from the database
' through G_objService, which SetService must set to a connected service before any load, save or
' delete. lObjStatus tracks the record's state: ClearData and a failed load set New, a successful
' LoadFromDB or SaveToDB sets Load, and a setter that really changes a value moves Load to Modify
' through ChangeObjStatus. SaveToDB chooses INSERT for New, UPDATE for Modify and no database call
' for Load, and builds the statement text with GetInsertSQL or GetUpdateSQL. LoadFromDB, SaveToDB
' and Delete trap errors with On Error and report them as a False result plus ErrorMessage. Option
' Strict Off allows the implicit conversions used by the String-typed numeric properties and by
' the date literal in ClearData.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports CalvoBex.SysConst.SysObjStatusConstants

Public Class MTWareHouse
Inherits CalvoBex.SysBaseCargo

''' <summary>
''' SaveToDB switches on this status. Only the ObjStatus setter, ClearData, LoadFromDB, CopyFromDB,
''' SaveToDB, Delete and ChangeObjStatus change it.
''' </summary>
Dim lObjStatus    As SysObjStatusConstants
''' <summary>
''' LoadFromDB, SaveToDB and Delete reset this to empty on entry. Their error handlers then append
''' ErrorToString() after any message already placed here.
''' </summary>
Dim strErrorMsg   As String
''' <summary>
''' This key goes into the WHERE clause of every load, update and delete. Its setter does not call
''' ChangeObjStatus.
''' </summary>
Dim strWareHouseNo As String
Dim strWareHouseNameC As String
Dim strWareHouseNameE As String
Dim strRemberCode As String
Dim lValidFlag    As Integer
Dim lDeleteFlag    As Integer
Dim strNote    As String
Dim lSubLevel    As Integer
Dim strFatherNo    As String
Dim strStandarCode    As String
Dim strClassNo    As String
Dim strPicPath1    As String
Dim strPicPath2    As String
Dim strMakingPersonNo    As String
Dim dtMakingDate    As Date
Dim strDepartmentNo    As String
Dim strSectionNo    As String
Dim cStandardQty    As Decimal
Dim cStandardArea    As Decimal
Dim cStandardVol    As Decimal
Dim cStandardWT    As Decimal
Dim cStandardPalletQty    As Decimal
Dim strWSObjectNo As String
''' <summary>
''' These six Decimal fields, through cTotalArea, are read and written only by their properties.
''' LoadDataFromDB, the two SQL builders and ClearData never touch them, so they keep their values
''' across a load, save or clear.
''' </summary>
Dim cStandardHei As Decimal
Dim cStandardRow As Decimal
Dim cStandardCol As Decimal
Dim cStandardFloor As Decimal
Dim cWareHouseType As Decimal
Dim cTotalArea As Decimal

Public Sub New()

   MyBase.New()
   ' SetDefaultNew runs ClearData, so a new object starts in New status with blank strings, zero
   ' numbers and a 1900-01-01 MakingDate.
   SetDefaultNew()
End Sub

''' <summary>
''' Stores the service only when DB_IsConnect reports a connection. On False, any earlier
''' G_objService is kept, so callers should check the result before loading or saving.
''' </summary>
Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
   If objSvc.DB_IsConnect Then
      G_objService = objSvc
      SetService = True
   Else
      SetService = False
   End If
End Function

Public Property ObjStatus() As SysObjStatusConstants
   Get
      ObjStatus = lObjStatus
   End Get
   Set(ByVal Value As SysObjStatusConstants)
      If lObjStatus <> Value Then
         lObjStatus = Value
      End If
   End Set
End Property

Public ReadOnly Property ErrorMessage() As String
   Get
      ErrorMessage = strErrorMsg
   End Get
End Property

Public Property WareHouseNo() As String
   Get
         WareHouseNo = strWareHouseNo
   End Get
   Set(ByVal Value As String)
         strWareHouseNo = Value
   End Set
End Property

Public Property WareHouseNameC() As String
   Get
         WareHouseNameC = strWareHouseNameC
   End Get
   Set(ByVal Value As String)
         ' This setter, like most below, compares first and calls ChangeObjStatus only on a real
         ' change. Assigning the same text again keeps a loaded object in Load, and SaveToDB then
         ' skips the write.
         If strWareHouseNameC <> Value Then
            strWareHouseNameC = Value
            ChangeObjStatus()
         End If
   End Set
End Property

''' <summary>
''' This property is typed String over a Decimal field. Option Strict Off converts in both
''' directions, so "12.5" is stored as 12.5 and read back as text. A non-numeric string raises a
''' conversion error from the setter.
''' </summary>
Public Property WareHouseType() As String
   Get
         WareHouseType = cWareHouseType
   End Get
   Set(ByVal Value As String)
         If cWareHouseType <> Value Then
            cWareHouseType = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property TotalArea() As String
   Get
         TotalArea = cTotalArea
   End Get
   Set(ByVal Value As String)
         If cTotalArea <> Value Then
            cTotalArea = Value
            ChangeObjStatus()
         End If
   End Set
End Property
Public Property StandardHei() As String
   Get
         StandardHei = cStandardHei
   End Get
   Set(ByVal Value As String)
         If cStandardHei <> Value Then
            cStandardHei = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property StandardRow() As String
   Get
         StandardRow = cStandardRow
   End Get
   Set(ByVal Value As String)
         If cStandardRow <> Value Then
            cStandardRow = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property StandardCol() As String
   Get
         StandardCol = cStandardCol
   End Get
   Set(ByVal Value As String)
         If cStandardCol <> Value Then
            cStandardCol = Value
            ChangeObjStatus()
         End If
   End Set
End Property
Public Property StandardFloor() As String
   Get
         StandardFloor = cStandardFloor
   End Get
   Set(ByVal Value As String)
         If cStandardFloor <> Value Then
            cStandardFloor = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property WareHouseNameE() As String
   Get
         WareHouseNameE = strWareHouseNameE
   End Get
   Set(ByVal Value As String)
         If strWareHouseNameE <> Value Then
            strWareHouseNameE = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property RemberCode() As String
   Get
         RemberCode = strRemberCode
   End Get
   Set(ByVal Value As String)
         If strRemberCode <> Value Then
            strRemberCode = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property ValidFlag() As Integer
   Get
         ValidFlag = lValidFlag
   End Get
   Set(ByVal Value As Integer)
         If lValidFlag <> Value Then
            lValidFlag = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property DeleteFlag() As Integer
   Get
         DeleteFlag = lDeleteFlag
   End Get
   Set(ByVal Value As Integer)
         If lDeleteFlag <> Value Then
            lDeleteFlag = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property Note() As String
   Get
         Note = strNote
   End Get
   Set(ByVal Value As String)
         If strNote <> Value Then
            strNote = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property SubLevel() As Integer
   Get
         SubLevel = lSubLevel
   End Get
   Set(ByVal Value As Integer)
         If lSubLevel <> Value Then
            lSubLevel = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property FatherNo() As String
   Get
         FatherNo = strFatherNo
   End Get
   Set(ByVal Value As String)
         If strFatherNo <> Value Then
            strFatherNo = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property StandarCode() As String
   Get
         StandarCode = strStandarCode
   End Get
   Set(ByVal Value As String)
         If strStandarCode <> Value Then
            strStandarCode = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property ClassNo() As String
   Get
         ClassNo = strClassNo
   End Get
   Set(ByVal Value As String)
         If strClassNo <> Value Then
            strClassNo = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property PicPath1() As String
   Get
         PicPath1 = strPicPath1
   End Get
   Set(ByVal Value As String)
         If strPicPath1 <> Value Then
            strPicPath1 = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property PicPath2() As String
   Get
         PicPath2 = strPicPath2
   End Get
   Set(ByVal Value As String)
         If strPicPath2 <> Value Then
            strPicPath2 = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property MakingPersonNo() As String
   Get
         MakingPersonNo = strMakingPersonNo
   End Get
   Set(ByVal Value As String)
         If strMakingPersonNo <> Value Then
            strMakingPersonNo = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property MakingDate() As Date
   Get
         MakingDate = dtMakingDate
   End Get
   Set(ByVal Value As Date)
         If dtMakingDate <> Value Then
            dtMakingDate = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property DepartmentNo() As String
   Get
         DepartmentNo = strDepartmentNo
   End Get
   Set(ByVal Value As String)
         If strDepartmentNo <> Value Then
            strDepartmentNo = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property SectionNo() As String
   Get
         SectionNo = strSectionNo
   End Get
   Set(ByVal Value As String)
         If strSectionNo <> Value Then
            strSectionNo = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property StandardQty() As Decimal
   Get
         StandardQty = cStandardQty
   End Get
   Set(ByVal Value As Decimal)
         If cStandardQty <> Value Then
            cStandardQty = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property StandardArea() As Decimal
   Get
         StandardArea = cStandardArea
   End Get
   Set(ByVal Value As Decimal)
         If cStandardArea <> Value Then
            cStandardArea = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property StandardVol() As Decimal
   Get
         StandardVol = cStandardVol
   End Get
   Set(ByVal Value As Decimal)
         If cStandardVol <> Value Then
            cStandardVol = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property StandardWT() As Decimal
   Get
         StandardWT = cStandardWT
   End Get
   Set(ByVal Value As Decimal)
         If cStandardWT <> Value Then
            cStandardWT = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property StandardPalletQty() As Decimal
   Get
         StandardPalletQty = cStandardPalletQty
   End Get
   Set(ByVal Value As Decimal)
         If cStandardPalletQty <> Value Then
            cStandardPalletQty = Value
            ChangeObjStatus()
         End If
   End Set
End Property

Public Property WSObjectNo() As String
   Get
      WSObjectNo = strWSObjectNo
   End Get
   Set(ByVal Value As String)
      strWSObjectNo = Value
   End Set
End Property


Public Function LoadFromDB(Optional ByVal lKey As String = "") As Boolean

   On Error GoTo GetErr

   strErrorMsg = ""
   ' With no argument, the current WareHouseNo is used as the key. If both are empty, the method
   ' returns False at once and leaves the fields, status and error text untouched.
   If lKey = "" Then lKey = strWareHouseNo
   If lKey = "" Then
      LoadFromDB = False
      Exit Function
   End If
   
   LoadFromDB = False
   
   If G_objService.DB_IsConnect Then
      
      ' A missing row also jumps to GetErr, even though no runtime error occurred. A key that is
      ' not found therefore returns False and wipes the object.
      If Not LoadDataFromDB(lKey) Then GoTo GetErr
      
      ' LoadDataFromDB fills every persisted column except the key, so the key is set here, after
      ' the row has been found.
      strWareHouseNo = lKey
      LoadFromDB = True
   Else
      strErrorMsg = "娌℃湁鏁版嵁搴撹仈缁?"
      GoTo GetErr
   End If
   lObjStatus = SysObjStatusLoad
   
   Exit Function
GetErr:
   ' ClearData blanks every persisted field, including the key, and sets status New. After a
   ' failed load the object is empty and never holds half-read data.
   ClearData()
   strErrorMsg = strErrorMsg & ErrorToString()
   LoadFromDB = False
   
End Function

''' <summary>
''' Turns a stored record into a template for a new one. The data stay, but the key is blanked and
''' status becomes New, so the next SaveToDB generates a fresh key and inserts.
''' </summary>
Public Function CopyFromDB(Optional ByVal lKey As String = "") As Boolean
   If lKey = "" Then lKey = strWareHouseNo
   If lKey = "" Then
      CopyFromDB = False
   ElseIf lKey = strWareHouseNo And lObjStatus = SysObjStatusLoad Then
      strWareHouseNo = ""
      lObjStatus = SysObjStatusNew
      CopyFromDB = True
   ElseIf LoadFromDB(lKey) Then
      strWareHouseNo = ""
      lObjStatus = SysObjStatusNew
      CopyFromDB = True
   Else
      CopyFromDB = False
   End If
End Function

Public Function SaveToDB() As Boolean

   Dim strSQL    As String
   On Error GoTo errHandle
   
   strErrorMsg = ""
   If G_objService.DB_IsConnect Then
      Select Case lObjStatus
            Case SysObjStatusNew
                  ' A new object without a key gets one from SB_GetNextIndex. The call passes the
                  ' two names MT_GetMaintainFieldName returns for MaintainTypeConstants.Masterial
                  ' at indexes 0 and 1, an empty string and "001". A key set in advance is
                  ' inserted as given. A key set to Nothing makes .Length raise, which lands in
                  ' errHandle.
                  If strWareHouseNo.Length = 0 Then
                      strWareHouseNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.Masterial, 0), G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.Masterial, 1), "", "001")
                  End If
                  strSQL = GetInsertSQL()
                  ' The generated key stays in strWareHouseNo even if the INSERT fails. A retry
                  ' therefore inserts with that same key instead of generating another.
                  If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                      lObjStatus = SysObjStatusLoad
                      SaveToDB = True
                  Else
                      strErrorMsg = "鏂板鏁版嵁閿欒!"
                      GoTo errHandle
                  End If
            Case SysObjStatusModify
                  strSQL = GetUpdateSQL()
                  If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                      lObjStatus = SysObjStatusLoad
                      SaveToDB = True
                  Else
                      strErrorMsg = "鏇存柊鏁版嵁閿欒!"
                      GoTo errHandle
                  End If
            ' Nothing has changed since the last load or save, so success is reported without
            ' touching the database.
            Case SysObjStatusLoad
                  SaveToDB = True
            ' This branch is reached for any other status, such as SysObjStatusUnload.
            Case Else
                  strErrorMsg = "褰撳墠瀵硅薄鐘舵€侀敊璇?"
                  GoTo errHandle
      End Select
   Else
      strErrorMsg = "娌℃湁鏁版嵁搴撹仈缁?"
      GoTo errHandle
   End If

Exit Function
errHandle:
   ' The status is left unchanged here, so a failed INSERT or UPDATE can be retried by calling
   ' SaveToDB again.
   strErrorMsg = strErrorMsg & ErrorToString()
   SaveToDB = False
End Function
Public Function Delete(Optional ByVal lKey As String = "") As Boolean

   Dim strSQL    As String
   On Error GoTo errHandle

   strErrorMsg = ""
   ' The key defaults to the current WareHouseNo. If both are empty, the method fails with a
   ' message and does not clear the object.
   If lKey = "" Then lKey = strWareHouseNo
   If lKey = "" Then
      Delete = False
      strErrorMsg = "璇疯緭鍏ョ紪鍙?"
      Exit Function
   End If
   
   Delete = False
   If G_objService.DB_IsConnect Then
      ' The key passes through SB_FormatSQLString before it is quoted, the same wrapping used for
      ' every text value in this class.
      strSQL = "Delete From MTWareHouse Where WareHouseNo= '" & G_objService.SB_FormatSQLString(lKey) & "'"
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            ' After a successful delete, ClearData below also blanks all fields. This happens even
            ' when lKey named a different row from the one this object holds.
            lObjStatus = SysObjStatusNew
            Delete = True
        Else
            strErrorMsg = "鍒犻櫎鏁版嵁閿欒!"
            GoTo errHandle
        End If
      Delete = True
   Else
      strErrorMsg = "娌℃湁鏁版嵁搴撹仈缁?"
      GoTo errHandle
   End If
   ClearData()
Exit Function
errHandle:
   strErrorMsg = strErrorMsg & ErrorToString()
   Delete = False
End Function

''' <summary>
''' Reads the first row matching lKey into the fields. When no row matches, it returns False with
''' the fields untouched. It never sets strWareHouseNo, which is left to LoadFromDB.
''' </summary>
Private Function LoadDataFromDB(ByVal lKey As String) As Boolean

   Dim rs        As ADODB.Recordset
   
   On Error GoTo errHandle
   
   rs = G_objService.DB_ExecSelectSQL("Select * From MTWareHouse Where WareHouseNo = '" & G_objService.SB_FormatSQLString(lKey) & "'", False)
   
   If rs.EOF Then
      rs.Close()
      LoadDataFromDB = False
      Exit Function
   End If
   LoadDataFromDB = True
   
   With rs
      ' Each column passes through the service helper SB_MyTrim, SB_MyVal or DB_MyDate before
      ' assignment. WSObjectNo is read last, after the numeric columns.
      strWareHouseNameC = G_objService.SB_MyTrim(.Fields("WareHouseNameC").Value)
      strWareHouseNameE = G_objService.SB_MyTrim(.Fields("WareHouseNameE").Value)
      strRemberCode = G_objService.SB_MyTrim(.Fields("RemberCode").Value)
      lValidFlag = G_objService.SB_MyVal(.Fields("ValidFlag").Value)
      lDeleteFlag = G_objService.SB_MyVal(.Fields("DeleteFlag").Value)
      strNote = G_objService.SB_MyTrim(.Fields("Note").Value)
      lSubLevel = G_objService.SB_MyVal(.Fields("SubLevel").Value)
      strFatherNo = G_objService.SB_MyTrim(.Fields("FatherNo").Value)
      strStandarCode = G_objService.SB_MyTrim(.Fields("StandarCode").Value)
      strClassNo = G_objService.SB_MyTrim(.Fields("ClassNo").Value)
      strPicPath1 = G_objService.SB_MyTrim(.Fields("PicPath1").Value)
      strPicPath2 = G_objService.SB_MyTrim(.Fields("PicPath2").Value)
      strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
      dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
      strDepartmentNo = G_objService.SB_MyTrim(.Fields("DepartmentNo").Value)
      strSectionNo = G_objService.SB_MyTrim(.Fields("SectionNo").Value)
      cStandardQty = G_objService.SB_MyVal(.Fields("StandardQty").Value)
      cStandardArea = G_objService.SB_MyVal(.Fields("StandardArea").Value)
      cStandardVol = G_objService.SB_MyVal(.Fields("StandardVol").Value)
      cStandardWT = G_objService.SB_MyVal(.Fields("StandardWT").Value)
      cStandardPalletQty = G_objService.SB_MyVal(.Fields("StandardPalletQty").Value)
      strWSObjectNo = G_objService.SB_MyTrim(.Fields("WSObjectNo").Value)
   End With
   rs.Close()
   Exit Function
errHandle:
   ' rs stays Nothing if DB_ExecSelectSQL itself failed, so it is checked before Close is called.
   If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
   strErrorMsg = strErrorMsg & ErrorToString()
   LoadDataFromDB = False
End Function

''' <summary>
''' Builds an UPDATE that rewrites all 22 non-key columns from the fields, for the row whose
''' WareHouseNo equals the current in-memory key. Text values are quoted and passed through
''' SB_FormatSQLString, and numbers are concatenated without quotes.
''' </summary>
Private Function GetUpdateSQL() As String
   Dim strSQL    As String
   
   strSQL = "Update MTWareHouse Set "
   strSQL = strSQL & "WareHouseNameC='" & G_objService.SB_FormatSQLString(strWareHouseNameC) & "',"
   strSQL = strSQL & "WareHouseNameE='" & G_objService.SB_FormatSQLString(strWareHouseNameE) & "',"
   strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
   strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
   strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
   strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
   strSQL = strSQL & "SubLevel=" & lSubLevel & ","
   strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
   strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
   strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
   strSQL = strSQL & "PicPath1='" & G_objService.SB_FormatSQLString(strPicPath1) & "',"
   strSQL = strSQL & "PicPath2='" & G_objService.SB_FormatSQLString(strPicPath2) & "',"
   strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
   ' After ClearData, this writes '1900-01-01 00:00:00'.
   strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
   strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
   strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
   strSQL = strSQL & "StandardQty=" & cStandardQty & ","
   strSQL = strSQL & "StandardArea=" & cStandardArea & ","
   strSQL = strSQL & "StandardVol=" & cStandardVol & ","
   strSQL = strSQL & "StandardWT=" & cStandardWT & ","
   strSQL = strSQL & "WSObjectNo='" & G_objService.SB_FormatSQLString(strWSObjectNo) & "',"
   ' The last SET item has no trailing comma, so adding a column after it means moving the comma
   ' as well.
   strSQL = strSQL & "StandardPalletQty=" & cStandardPalletQty & ""
   strSQL = strSQL & " Where WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"

   GetUpdateSQL = strSQL
End Function

''' <summary>
''' The column list and the Values list must stay in the same order, 23 entries each. In both lists
''' WSObjectNo sits between StandardWT and StandardPalletQty.
''' </summary>
Private Function GetInsertSQL() As String

   Dim strSQL    As String
   
   strSQL = "Insert Into MTWareHouse ("
   strSQL = strSQL & "WareHouseNo,"
   strSQL = strSQL & "WareHouseNameC,"
   strSQL = strSQL & "WareHouseNameE,"
   strSQL = strSQL & "RemberCode,"
   strSQL = strSQL & "ValidFlag,"
   strSQL = strSQL & "DeleteFlag,"
   strSQL = strSQL & "Note,"
   strSQL = strSQL & "SubLevel,"
   strSQL = strSQL & "FatherNo,"
   strSQL = strSQL & "StandarCode,"
   strSQL = strSQL & "ClassNo,"
   strSQL = strSQL & "PicPath1,"
   strSQL = strSQL & "PicPath2,"
   strSQL = strSQL & "MakingPersonNo,"
   strSQL = strSQL & "MakingDate,"
   strSQL = strSQL & "DepartmentNo,"
   strSQL = strSQL & "SectionNo,"
   strSQL = strSQL & "StandardQty,"
   strSQL = strSQL & "StandardArea,"
   strSQL = strSQL & "StandardVol,"
   strSQL = strSQL & "StandardWT,"
   strSQL = strSQL & "WSObjectNo,"
   strSQL = strSQL & "StandardPalletQty"
   strSQL = strSQL & ") Values("
   ' The key is inserted as held, so SaveToDB must fill it before calling this method.
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNameC) & "',"
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNameE) & "',"
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
   strSQL = strSQL & lValidFlag & ","
   strSQL = strSQL & lDeleteFlag & ","
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
   strSQL = strSQL & lSubLevel & ","
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPicPath1) & "',"
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPicPath2) & "',"
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
   strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
   strSQL = strSQL & cStandardQty & ","
   strSQL = strSQL & cStandardArea & ","
   strSQL = strSQL & cStandardVol & ","
   strSQL = strSQL & cStandardWT & ","
   strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWSObjectNo) & "',"
   strSQL = strSQL & cStandardPalletQty & ""
   strSQL = strSQL & ")"

   GetInsertSQL = strSQL

End Function

''' <summary>
''' Resets every persisted field and sets status New. The six layout fields, from WareHouseType to
''' StandardFloor, are not reset, and neither is strErrorMsg.
''' </summary>
Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
   lObjStatus = SysObjStatusNew
      strWareHouseNo = ""
      strWareHouseNameC = ""
      strWareHouseNameE = ""
      strRemberCode = ""
      lValidFlag = 0
      lDeleteFlag = 0
      strNote = ""
      lSubLevel = 0
      strFatherNo = ""
      strStandarCode = ""
      strClassNo = ""
      strPicPath1 = ""
      strPicPath2 = ""
      strMakingPersonNo = ""
      ' Option Strict Off lets this string literal convert to Date, so a MakingDate that is never
      ' set is saved as 1900-01-01 00:00:00.
      dtMakingDate = "1900-01-01"
      strDepartmentNo = ""
      strSectionNo = ""
      cStandardQty = 0
      cStandardArea = 0
      cStandardVol = 0
      cStandardWT = 0
      cStandardPalletQty = 0
      strWSObjectNo = ""
End Sub

Private Sub SetDefaultNew()
   ClearData()
End Sub

''' <summary>
''' Only Load becomes Modify. A New object stays New so its edits are still inserted, Modify stays
''' Modify, and Unload is left alone, so SaveToDB still rejects it.
''' </summary>
Private Sub ChangeObjStatus()
   Select Case lObjStatus
      Case SysObjStatusNew
      Case SysObjStatusModify
      Case SysObjStatusLoad
         lObjStatus = SysObjStatusModify
      Case SysObjStatusUnload
   End Select

End Sub

End Class
