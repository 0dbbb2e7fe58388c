Option Strict Off
Option Explicit On

Partial Public Class SvcSysOperate
    Inherits WelraVio.SysPageBase


    ''' <summary>
    ''' Takes a comma-separated list of privilege control IDs as parameter 1 and runs one delete
    ''' against SysPrvControl. An empty parameter skips all work and writes no return XML. The
    ''' result check writes status 1 on success and status 0 on failure, each with the service's
    ''' current error message.
    ''' </summary>
    Private Function PrveUserGrpDelControl(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim strPrevlige As String
        Dim bln As Boolean
        Dim strSQL As String
        Dim strAppend As String
        Dim i As Int32
        strPrevlige = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        bln = True
        strSQL = ""
        strAppend = ""

        If strPrevlige <> "" Then
            ' Each list item goes through SB_MyVal before it is joined into the SQL text, so only
            ' numeric values reach the WHERE clause.
            For i = 1 To G_objService.SB_SeperateGetCount(strPrevlige, ",")
                strAppend = strAppend & " OR PrvControlID=" & G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strPrevlige, i, ","))
            Next
            ' Right with Length - 3 drops the leading " OR" from the fragment. For the input "5",
            ' the fragment is " OR PrvControlID=5", and the statement becomes "Delete from
            ' SysPrvControl Where ( PrvControlID=5)".
            strSQL = "Delete from SysPrvControl Where (" & Right(strAppend, strAppend.Length - 3) & ")"
            If strSQL.Length > 0 Then
                bln = G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If
            If bln Then
                GetXmlRetBase(oXMLRet, oRootRet, 1, G_objService.ErrorMessage)
            Else
                GetXmlRetBase(oXMLRet, oRootRet, 0, G_objService.ErrorMessage)
            End If
        End If
    End Function
    Private Function PrveUserClearPwd(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function
    ''' <summary>
    ''' Marks every unread MsgToPerson row whose ToPersonID equals parameter 1 as read, stamping it
    ''' with the service's current time. Rows that are already read keep their original ReadDate
    ''' because of the ReadFlag=0 filter.
    ''' </summary>
    Private Function MsgSetStatus(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim lMsgID As Int32
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        lMsgID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        ' A zero or negative ID, including text that SB_MyVal cannot parse, writes status 0 and
        ' runs no update.
        If lMsgID > 0 Then
            Call G_objService.DB_ExecUpdateSQL("Update MsgToPerson Set ReadFlag = 1,ReadDate='" & G_objService.SB_GetTimeNow & "' Where ReadFlag=0 And ToPersonID =" & lMsgID, False)
            GetXmlRetBase(oXMLRet, oRootRet, 1, m_strErrorMsg)
            MsgSetStatus = True
        Else
            GetXmlRetBase(oXMLRet, oRootRet, 0, m_strErrorMsg)
        End If
    End Function

    ''' <summary>
    ''' Removes message recipients: parameter 2 is a comma-separated list of ToPersonID values, and
    ''' parameter 1 only has to be positive for any delete to run.
    ''' </summary>
    Private Function MsgSendDelUser(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim lMsgID As Int32
        Dim strUserList As String
        Dim i As Int32
        Dim strUser As String
        Dim strSQL As String
        Dim objMsg As AWSvcMain.OAMsgTo
        lMsgID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        strUserList = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 2))
        strUser = ""
        strSQL = ""
        objMsg = New AWSvcMain.OAMsgTo
        Call objMsg.SetService(G_objService)
        If lMsgID > 0 Then

            ' Builds one batch with a separate Delete statement per recipient, joined by CRLF. For
            ' the list "3,8", that gives two statements, both sent in a single database call
            ' below. Each ID passes through SB_MyVal, so non-numeric items become numbers before
            ' they reach the SQL.
            For i = 1 To G_objService.SB_SeperateGetCount(strUserList, ",")
                strSQL = strSQL & "Delete MSGToPerson where ToPersonID=" & G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strUserList, i, ",")) & vbCrLf
            Next
        End If
        If strSQL.Length > 0 Then
            Call G_objService.DB_ExecSelectSQL(strSQL, False)
        End If

        ' The success status is written whatever the message ID was and whether or not any rows
        ' were deleted.
        GetXmlRetBase(oXMLRet, oRootRet, 1, "移除成功!")
        MsgSendDelUser = True
    End Function
    ''' <summary>
    ''' Adds message recipients: parameter 1 is the message ID and parameter 2 is a comma-separated
    ''' list of person numbers, and each person is saved as one recipient record through the OAMsgTo
    ''' object.
    ''' </summary>
    Private Function MsgSendAddUser(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim lMsgID As Int32
        Dim strUser As String
        Dim i As Int32
        Dim objMsg As AWSvcMain.OAMsgTo
        lMsgID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        strUser = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 2))
        objMsg = New AWSvcMain.OAMsgTo
        Call objMsg.SetService(G_objService)
        If lMsgID > 0 Then

            For i = 1 To G_objService.SB_SeperateGetCount(strUser, ",")
                ' The same object is reused for every recipient. ClearData resets it first, so
                ' fields from the previous person's save do not carry into the next insert.
                Call objMsg.ClearData(False)
                objMsg.ToPersonNo = G_objService.SB_SeperateGetItem(strUser, i, ",")
                objMsg.MessageID = lMsgID
                Call objMsg.SaveToDB()
            Next
        End If

        ' Reports success even when the message ID was not positive and nothing was saved.
        GetXmlRetBase(oXMLRet, oRootRet, 1, "添加成功!")
        MsgSendAddUser = True

    End Function
    ''' <summary>
    ''' Merges the not-yet-prepared lines of one outbound pre-order (ReadyItemQty = 0) so that lines
    ''' sharing cargo number, name, price, code, style, package name and per-package quantity become
    ''' a single line. Quantities, amounts and package counts are summed. It returns True
    ''' without writing anything into the return XML.
    ''' </summary>
    Private Function WMSB2CTotal(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim objOutPreItem As Fennoza.AWWMSMain.WMSOutPreItem
        Dim rsItem As ADODB.Recordset
        Dim rs As ADODB.Recordset
        Dim lOutPreID As Int32
        Dim strSQL As String
        Dim i As Int32
        Dim j As Int32
        objOutPreItem = New Fennoza.AWWMSMain.WMSOutPreItem
        objOutPreItem.SetService(G_objService)
        lOutPreID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        ' The aggregate query is read before any line is deleted, so the sums come from the
        ' original lines. For example, two lines for the same cargo with quantities 3 and 5 become
        ' one line with quantity 8. OutPreQtyPerPackage is kept as it was.
        strSQL = "select distinct(OutPreItemCargoNo),OutPreMainID,OutPreItemCargoName,OutPreItemPri,OutPreItemCodeNo,OutPreItemStyleNo,PackageName,sum(OutPrePackageQty) as OutPrePackageQty,sum(OutPreItemAmount) as OutPreItemAmount,sum(OutPreItemQty) as OutPreItemQty,OutPreQtyPerPackage" & _
            " from WMSOutPreItem where OutPreMainId =" & lOutPreID & " and ReadyItemQty =" & 0
        strSQL = strSQL & " group by OutPreItemCargoNo,OutPreItemCargoName,OutPreItemPri,OutPreMainID,OutPreItemCodeNo,OutPreItemStyleNo,PackageName,OutPreQtyPerPackage"
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        strSQL = "select * from WMSOutPreItem where OutPreMainId=" & lOutPreID & " and ReadyItemQty =" & 0
        rsItem = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' First pass: delete every original unprepared line of this pre-order by its OutPreItemId.
        ' Lines that already have a ready quantity are neither deleted nor merged.
        For i = 1 To rsItem.RecordCount
            objOutPreItem.ClearData(False)
            objOutPreItem.Delete(G_objService.SB_MyVal(rsItem.Fields("OutPreItemId").Value))
            rsItem.MoveNext()
        Next
        ' Second pass: insert one new line per aggregate row. ClearData before each fill keeps one
        ' group's values from leaking into the next insert.
        For j = 1 To rs.RecordCount
            objOutPreItem.ClearData(False)
            objOutPreItem.OutPreItemCargoNo = G_objService.SB_MyTrim(rs.Fields("OutPreItemCargoNo").Value)
            objOutPreItem.OutPreMainID = G_objService.SB_MyVal(rs.Fields("OutPreMainID").Value)
            objOutPreItem.OutPreItemCargoName = G_objService.SB_MyTrim(rs.Fields("OutPreItemCargoName").Value)
            objOutPreItem.OutPreItemPri = G_objService.SB_MyVal(rs.Fields("OutPreItemPri").Value)
            objOutPreItem.OutPreItemAmount = G_objService.SB_MyVal(rs.Fields("OutPreItemAmount").Value)
            objOutPreItem.OutPreItemQty = G_objService.SB_MyVal(rs.Fields("OutPreItemQty").Value)
            objOutPreItem.OutPreQtyPerPackage = G_objService.SB_MyVal(rs.Fields("OutPreQtyPerPackage").Value)
            objOutPreItem.OutPreItemCodeNo = G_objService.SB_MyTrim(rs.Fields("OutPreItemCodeNo").Value)
            objOutPreItem.OutPreItemStyleNo = G_objService.SB_MyTrim(rs.Fields("OutPreItemStyleNo").Value)
            objOutPreItem.OutPrePackageQty = G_objService.SB_MyVal(rs.Fields("OutPrePackageQty").Value)
            objOutPreItem.PackageName = G_objService.SB_MyTrim(rs.Fields("PackageName").Value)
            objOutPreItem.SaveToDB()
            rs.MoveNext()
        Next
        Return True
    End Function
    ''' <summary>
    ''' Loads the B2C express record named by parameter 1 and sets both B2CStatus and B2CSiteStatus
    ''' to 7 and ReturnStatus to 0, then saves it. If the load fails, nothing is saved and the
    ''' function returns its default False. In neither case is a return status written to the XML.
    ''' </summary>
    Private Function B2CBetweenReturnGoods(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim objB2CExpress As Fennoza.AWB2C.B2CExpress
        Dim lB2CID As Int32
        objB2CExpress = New Fennoza.AWB2C.B2CExpress
        objB2CExpress.SetService(G_objService)
        ' The parameter is read through SB_MyVal before it is assigned to the Int32.
        lB2CID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        If objB2CExpress.LoadFromDB(lB2CID) Then
            objB2CExpress.B2CStatus = 7
            objB2CExpress.B2CSiteStatus = 7
            objB2CExpress.ReturnStatus = 0
            objB2CExpress.SaveToDB()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Applies the same state change as B2CBetweenReturnGoods: both statuses become 7, ReturnStatus
    ''' becomes 0, and the record is saved only if it loaded. The default False is returned when it
    ''' did not load.
    ''' </summary>
    Private Function B2CReturnGoods(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim objB2CExpress As Fennoza.AWB2C.B2CExpress
        Dim lB2CID As Int32
        objB2CExpress = New Fennoza.AWB2C.B2CExpress
        objB2CExpress.SetService(G_objService)
        lB2CID = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        If objB2CExpress.LoadFromDB(lB2CID) Then
            objB2CExpress.B2CStatus = 7
            objB2CExpress.B2CSiteStatus = 7
            objB2CExpress.ReturnStatus = 0
            objB2CExpress.SaveToDB()
            Return True
        End If
    End Function
    ''' <summary>
    ''' Loads an order accident record by ID and sends its fields back as a single comma-joined
    ''' string in a "result" element. The client has to split that string by position, so the order
    ''' of the fields here is the contract with the caller.
    ''' </summary>
    Private Function B2CKPIShow(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim lID As Int32
        Dim strReturn As String
        Dim objOADoc As AWSvcMain.SvcOrderAccident
        lID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        objOADoc = New AWSvcMain.SvcOrderAccident
        Call objOADoc.SetService(G_objService)
        If objOADoc.LoadFromDB(lID) Then
            '事故相关公司
            strReturn = objOADoc.AcdFromCompObj & "," & objOADoc.AcdCompType & "," & objOADoc.AcdCompLevel & "," & objOADoc.AcdPoint & ","
            strReturn = strReturn & objOADoc.AcdOpPoint & "," & objOADoc.AcdSatiLevel & "," & objOADoc.AcdCompObjNo & "," & objOADoc.AcdCompSen & ","
            strReturn = strReturn & objOADoc.AcdCompPerson & "," & objOADoc.AcdBadValue & "," & objOADoc.AcdBadFeePre & "," & objOADoc.AcdBadFeeFact & ","
            strReturn = strReturn & objOADoc.AcdAdvise & "," & objOADoc.MakingPerson & "," & objOADoc.MakingDate & "," & objOADoc.AcdReson & "," & objOADoc.AcdBadNote

        End If
        ' Status 1 and the result element are written even when the load failed. In that case
        ' strReturn was never assigned.
        GetXmlRetBase(oXMLRet, oRootRet, 1, "Successfully!")
        AddOneElem(oXMLRet, oRootRet, "result", strReturn)
        Return True
    End Function
    ''' <summary>
    ''' Converts the sales lead whose ID is parameter 1 by handing it to MySaleBase.CvtToObject. On
    ''' failure, that object's ErrorMessage goes back to the client with status 0.
    ''' </summary>
    Public Function ConvertCRMToObject(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim lCRMID As Int32
        Dim objSaleBase As AlleVel.MySaleBase
        lCRMID = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        objSaleBase = New AlleVel.MySaleBase
        objSaleBase.SetService(G_objService)
        If objSaleBase.CvtToObject(lCRMID) Then
            GetXmlRetBase(oXMLRet, oRootRet, 1, "生成业务对象成功!")
            Return True
        Else
            GetXmlRetBase(oXMLRet, oRootRet, 0, objSaleBase.ErrorMessage)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds, but does not run, an INSERT into SysAccLog; the caller decides when to execute it.
    ''' The operator number comes from LG_GetParaStr(101), the same value DeskTopUpdate uses to
    ''' identify the current employee. The timestamp is taken from the service clock when the string
    ''' is built.
    ''' </summary>
    Public Function GetAccLogSQL(ByVal lInvoID As Int32, _
                             ByVal lLogType As Int32, _
                             ByVal strNote As String, _
                             ByVal strInvoiceCode As String, _
                             ByVal strCallCode As String, _
                             ByVal strCheckCode As String, _
                             ByVal strSubAccountCode As String, _
                             ByVal cOverFeeAmount As Decimal, _
                             ByVal lAccountPayType As Int32, _
                             ByVal strBankNo As String, _
                             ByVal strFeeTypeNo As String) As String
        Dim strSQL As String

        ' The column list and the value list below must stay in the same order. OperateNote comes
        ' after OverFeeAmount, and AccountPayType comes after BankNo, so a column added to one
        ' list needs its value at the same position in the other.
        strSQL = "Insert Into SysAccLog ("
        strSQL = strSQL & "AccLogType,"
        strSQL = strSQL & "AccountID,"
        strSQL = strSQL & "OperateDate,"
        strSQL = strSQL & "OperatePersonNo,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "CallCode,"
        strSQL = strSQL & "CheckCode,"
        strSQL = strSQL & "SubAccountCode,"
        strSQL = strSQL & "OverFeeAmount,"
        strSQL = strSQL & "OperateNote,"
        strSQL = strSQL & "BankNo,"
        strSQL = strSQL & "AccountPayType,"
        strSQL = strSQL & "FeeTypeNo"
        strSQL = strSQL & ") Values("
        ' The integer and decimal arguments are concatenated without quotes. Every string argument
        ' goes through SB_FormatSQLString and is wrapped in single quotes.
        strSQL = strSQL & lLogType & ","
        strSQL = strSQL & lInvoID & ","
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strSQL = strSQL & cOverFeeAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSQL = strSQL & lAccountPayType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"
        strSQL = strSQL & ")"
        GetAccLogSQL = strSQL
    End Function

    ''' <summary>
    ''' Finds the order bill by parameter 1, reads its OrderSeaID, and sets StatusContainerType to 1
    ''' on that sea order. It writes no return XML and returns the default False.
    ''' </summary>
    Public Function SetConOver(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean

        Dim lID As Int32
        Dim rs As ADODB.Recordset
        lID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))

        ' A non-positive or non-numeric ID skips both queries.
        If lID > 0 Then
            rs = G_objService.DB_ExecSelectSQL("Select * from SvcOrderBill Where OrderBillID=" & lID, False)
            If Not rs.EOF Then
                G_objService.DB_ExecUpdateSQL("Update SvcOrderSea Set StatusContainerType=1 where OrderSeaID=" & G_objService.SB_MyVal(rs.Fields("OrderSeaID").Value), False)
            End If
        End If
    End Function
    ''' <summary>
    ''' Replaces the current employee's desktop layout, which is stored per privilege group.
    ''' Parameter 2 is a "|"-separated list of segments. In each segment, the first character is the
    ''' row index, one separator character follows, and the rest is a comma-separated list of
    ''' desktop item IDs.
    ''' </summary>
    Public Function DeskTopUpdate(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim objDeskTopUse As Fennoza.AWSysPrevlige.SysDeskTopUser
        Dim lOrderIndex As Int32
        Dim lPreviligeID As Int32
        Dim rs As ADODB.Recordset
        ' These arrays have bounds 0 to 10 and are filled from index 1, so the layout string can
        ' hold at most ten segments.
        Dim strRowArry(10) As String
        Dim strColumnArry(10) As String
        Dim strRowIndexArryStr As String
        Dim strColumnStrArry(10) As String
        Dim strColumnIndexStr As String
        Dim strArryItem As String
        Dim bln As Boolean
        Dim i As Int32
        Dim j As Int32
        bln = False
        objDeskTopUse = New Fennoza.AWSysPrevlige.SysDeskTopUser
        Call objDeskTopUse.SetService(G_objService)
        strRowIndexArryStr = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        strColumnIndexStr = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 2))
        lOrderIndex = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 3))
        ' For "1:5,7|2:9", row 1 gets items 5 and 7 and row 2 gets item 9. Segments of two
        ' characters or fewer leave their slots as Nothing.
        For i = 1 To G_objService.SB_SeperateGetCount(strColumnIndexStr, "|")
            strRowArry(i) = G_objService.SB_SeperateGetItem(strColumnIndexStr, i, "|")
            If Len(strRowArry(i)) > 2 Then

                strColumnArry(i) = Left(strRowArry(i), 1)
                strColumnStrArry(i) = Right(strRowArry(i), Len(strRowArry(i)) - 2)
            End If
        Next
        ' The privilege group is looked up from the logged-in employee number. If the employee is
        ' unknown, the function exits before any delete, so the existing layout stays untouched.
        rs = G_objService.DB_ExecSelectSQL("Select PreviligeID from MTEmployee Where MTEmployee.EmployeeNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "'", False)
        If Not rs.EOF Then
            lPreviligeID = G_objService.SB_MyVal(rs.Fields("PreviligeID").Value)
        Else
            Exit Function
        End If
        ' Every desktop row of the employee's privilege group is deleted before the new rows are
        ' inserted. The save is therefore a full replacement, not a merge.
        G_objService.DB_ExecUpdateSQL("Delete SysDeskTopUser from MTEmployee,SysDeskTopUser where SysDeskTopUser.PreviligeID=MTEmployee.PreviligeID and MTEmployee.EmployeeNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "'", False)
        For i = 1 To G_objService.SB_SeperateGetCount(strColumnIndexStr, "|")
            For j = 1 To G_objService.SB_SeperateGetCount(strColumnStrArry(i), ",")
                ' ObjStatus is set to New on every pass, so each SaveToDB inserts a fresh row
                ' instead of updating the one saved on the previous iteration.
                objDeskTopUse.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjectStatus_New
                objDeskTopUse.PreviligeID = lPreviligeID
                objDeskTopUse.RowIndex = CInt(strColumnArry(i))
                objDeskTopUse.DeskTopItemID = G_objService.SB_SeperateGetItem(strColumnStrArry(i), j, ",")
                ' OrderIndex is the item's 1-based position within its row segment. In the example
                ' above, item 7 gets order 2 in row 1.
                objDeskTopUse.OrderIndex = j
                objDeskTopUse.SaveToDB()
            Next
        Next
        ' The subquery picks, within this privilege group, the lowest DeskTopUserID for each
        ' DeskTopItemID. Any row of this group whose ID is not in that set is deleted. An item placed twice in
        ' the new layout therefore keeps only its first inserted placement.
        G_objService.DB_ExecUpdateSQL("Delete SysDeskTopUser where SysDeskTopUser.PreviligeID=" & lPreviligeID & " and SysDeskTopUser.DeskTopUserID not in (select min(SysDeskTopUser.DeskTopUserID) from SysDeskTopUser where SysDeskTopUser.PreviligeID=" & lPreviligeID & " group by DeskTopItemID)", False)
    End Function
    ''' <summary>
    ''' Copies a saved address (name, contact and phone from TsObjAddress) onto a truck bill.
    ''' Parameter 3 chooses the slot on the bill: 1 getting, 2 loading, 3 sending, 4 return.
    ''' </summary>
    Private Function CWTrkAddressAdd(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim objAddress As AWSvcMain.TsObjAddress
        Dim lTruckID As Int32
        Dim lAddressID As Int32
        Dim lKey As Int32
        Dim rs As ADODB.Recordset
        objAddress = New AWSvcMain.TsObjAddress
        Call objAddress.SetService(G_objService)
        lTruckID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        ' The parameter is read through SB_MyVal into an Int32. The ID is then
        ' concatenated into the lookup SQL.
        lAddressID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 2))
        lKey = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 3))
        rs = G_objService.DB_ExecSelectSQL("Select * from TsObjAddress where ObjAddressID=" & lAddressID, False)
        ' An unknown address ID, or a slot key outside 1 to 4, changes nothing. Success is still
        ' reported below.
        If Not rs.EOF Then
            If lKey = 1 Then
                ' All three copied values go through SB_FormatSQLString before quoting, because
                ' they come from stored address data rather than from numeric parameters.
                Call G_objService.DB_ExecUpdateSQL(" Update SvcTruckBill set GettingAddress='" & G_objService.SB_FormatSQLString(rs.Fields("AddressName").Value & "") & "',TrkLinkMan='" & G_objService.SB_FormatSQLString(rs.Fields("AddressContact").Value & "") & "',TrkTel='" & G_objService.SB_FormatSQLString(rs.Fields("AddressTel").Value & "") & "' where SvcTruckBill.TruckBillID=" & lTruckID, False)
            ElseIf lKey = 2 Then
                Call G_objService.DB_ExecUpdateSQL(" Update SvcTruckBill set LoadingAddress='" & G_objService.SB_FormatSQLString(rs.Fields("AddressName").Value & "") & "',LoadContactor='" & G_objService.SB_FormatSQLString(rs.Fields("AddressContact").Value & "") & "',LoadTel='" & G_objService.SB_FormatSQLString(rs.Fields("AddressTel").Value & "") & "' where SvcTruckBill.TruckBillID=" & lTruckID, False)
            ElseIf lKey = 3 Then
                Call G_objService.DB_ExecUpdateSQL(" Update SvcTruckBill set SendingAddress='" & G_objService.SB_FormatSQLString(rs.Fields("AddressName").Value & "") & "',SendContactor='" & G_objService.SB_FormatSQLString(rs.Fields("AddressContact").Value & "") & "',SendTel='" & G_objService.SB_FormatSQLString(rs.Fields("AddressTel").Value & "") & "' where SvcTruckBill.TruckBillID=" & lTruckID, False)
            ElseIf lKey = 4 Then
                Call G_objService.DB_ExecUpdateSQL(" Update SvcTruckBill set ReturnAddress='" & G_objService.SB_FormatSQLString(rs.Fields("AddressName").Value & "") & "',RetContactor='" & G_objService.SB_FormatSQLString(rs.Fields("AddressContact").Value & "") & "',RetTel='" & G_objService.SB_FormatSQLString(rs.Fields("AddressTel").Value & "") & "' where SvcTruckBill.TruckBillID=" & lTruckID, False)
            End If
        End If
        GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
    End Function
    ''' <summary>
    ''' Tells the caller whether the fee with ID parameter 1 exists with a nonzero FeeOverFlag. It
    ''' returns True only in that case. A zero flag and a missing fee both give False, and no return
    ''' XML is written.
    ''' </summary>
    Private Function DoFeeEdit(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim lFeeOrderID As Int32
        Dim rs As ADODB.Recordset
        lFeeOrderID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        rs = G_objService.DB_ExecSelectSQL("Select * from SvcOrderFee where SvcOrderFee.FeeOverFlag!=0 and SvcOrderFee.OrderFeeID=" & lFeeOrderID, False)
        If Not rs.EOF Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
