Imports CalvoBex

Imports AWSysMonthGrp

Imports System.Xml
Imports WelraVio
Imports ADODB

Imports Fennoza.AWConYard
Imports Fennoza.AWTruckBase
Imports AWSvcMain
Imports Fennoza.AWSysScript
Imports Fennoza.SysDataImport


Imports Fennoza.AWWeiXin

Imports DorneZo

Imports Newtonsoft.Json

Imports BelneTo

Imports AWConManage
Imports Fennoza.SysInterface
Imports AWSysWeb.SysWebControl

Partial Public Class SvcSysOperate
    Inherits WelraVio.SysPageBase


    ''' <summary>
    ''' Handlers for a web-service page, each taking the request XML and its root plus a return XML
    ''' and its root, reading positional parameters with GetOtherPara and reporting through its
    ''' Boolean result, m_strErrorMsg and elements added to the return XML. All database access,
    ''' current time, session parameters and flow numbers go through the shared G_objService. A yard
    ''' move copies a pending operation's target slot onto the container's in/out record and logs a
    ''' completed move record. Bill-log confirmation writes logged values back into their tables in
    ''' ID order, and booking status changes follow fixed transitions. Express-order handlers check
    ''' a whole comma-separated batch with one count query, then change each order in turn and stop
    ''' at the first failure.
    ''' </summary>
    Private Function ConYMoveLocation(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim lngOPID As Integer
        Dim oConYInOut As New ConYInOut
        oConYInOut.SetService(G_objService)

        Dim oOP As New ConYOperate
        oOP.SetService(G_objService)
        Dim oOPM As ConYOPMoveLocation
        Dim oNewOP As New ConYOperate
        oNewOP.SetService(G_objService)


        oOPM = New ConYOPMoveLocation
        oOPM.SetService(G_objService)
        ' Parameter 1 is the yard operation ID; zero or a negative value returns False before
        ' anything is loaded or written.
        lngOPID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        If lngOPID <= 0 Then
            Return False
        End If
        If oOP.LoadFromDB(lngOPID) = True Then
            ' Finds the container's in/out record by the operation's container code, with single
            ' quotes doubled to keep the code a literal; only the first returned row is used.
            Dim sqlstring As String = "Select ConYInOut.ConYInOutID, ConYInOut.OutOrderBillID from ConYInOut where ConYInOut.ContainerCode='" & Replace(oOP.ConYContainerCode, "'", "''") & "'"

            Dim oRSTemp As Recordset = G_objService.DB_ExecSelectSQL(sqlstring, False)
            If oRSTemp.EOF = False Then
                ' A positive OutOrderBillID means the container has already left on an order, so
                ' the move is refused and the operation's error text is appended to the message.
                If G_objService.SB_MyVal(oRSTemp.Fields("OutOrderBillID").Value) > 0 Then
                    m_strErrorMsg = "场中无此箱！" & oOP.ErrorMessage
                    Return False
                End If

                If oConYInOut.LoadFromDB(G_objService.SB_MyVal(oRSTemp.Fields("ConYInOutID").Value)) = True Then
                    ' The from-slot comes from the in/out record's current position and the
                    ' to-slot from the operation, so this must run before the in/out record is
                    ' moved further down.
                    oOPM.LCFromFloor = oConYInOut.ConYFloor
                    oOPM.LCFromCol = oConYInOut.ConYCol
                    oOPM.LCFromRow = oConYInOut.ConYRow
                    oOPM.LCFromRegion = oConYInOut.ConYRegion
                    oOPM.LCToRegion = oOP.ConYRegion
                    oOPM.LCToFloor = oOP.ConYFloor
                    oOPM.LCToCol = oOP.ConYCol
                    oOPM.LCToRow = oOP.ConYRow
                    oOPM.ConYInOutID = oConYInOut.ConYInOutID
                    oOPM.MakingDate = oOP.MakingDate
                    oOPM.MakingPersonNo = oOP.MakingPersonNo
                    ' Move and finish times are both now and OverFlag is 1, so the move record is
                    ' written as already completed rather than pending.
                    oOPM.MoveDate = G_objService.SB_GetTimeNow
                    oOPM.OverDate = G_objService.SB_GetTimeNow
                    oOPM.OverFlag = 1
                    ' The finishing person and warehouse come from session parameters 101 and 110;
                    ' parameter 101 is also written as the finishing person in the SQL below.
                    oOPM.OverPersonNo = G_objService.LG_GetParaStr(101)
                    oOPM.WareHouseNo = G_objService.LG_GetParaStr(110)
                    oOPM.SaveToDB()

                    ' Links the operation to the in/out record it moved before the operation is
                    ' marked finished by direct SQL.
                    oOP.ConYInOutID = oConYInOut.ConYInOutID
                    oOP.SaveToDB()

                    sqlstring = "Update ConYOperate Set OPOverFlag=1,OPOverPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "',OPOverDate='" & G_objService.SB_GetTimeNow() & "'" & " Where ConYOperateID=" & lngOPID.ToString
                    G_objService.DB_ExecUpdateSQL(sqlstring, False)
                    oOP.OPOverFlag = 1

                    ' Finds type-1 operations on the same in/out record; only the first row found
                    ' gets its slot set to the new position.
                    sqlstring = "Select ConYOperate.ConYOperateID from ConYOperate where ConYOperate.ConYInOutID='" & oConYInOut.ConYInOutID & "'"
                    sqlstring = sqlstring & " And ConYOperate.ConYOperateType = 1"
                    oRSTemp = G_objService.DB_ExecSelectSQL(sqlstring, False)
                    If oRSTemp.EOF = False Then

                        oNewOP.LoadFromDB(G_objService.SB_MyVal(oRSTemp.Fields("ConYOperateID").Value))
                        oNewOP.ConYRegion = oOP.ConYRegion
                        oNewOP.ConYFloor = oOP.ConYFloor
                        oNewOP.ConYCol = oOP.ConYCol
                        oNewOP.ConYRow = oOP.ConYRow
                        oNewOP.SaveToDB()

                    End If

                    ' The in/out record itself moves last, because its old position was needed for
                    ' the move record's from-slot.
                    oConYInOut.ConYFloor = oOP.ConYFloor
                    oConYInOut.ConYCol = oOP.ConYCol
                    oConYInOut.ConYRow = oOP.ConYRow
                    oConYInOut.ConYRegion = oOP.ConYRegion

                    oConYInOut.SaveToDB()

                End If
            End If
        End If
        ' The result reads OPOverFlag from the oOP object in memory. An operation that does not
        ' load, or a container with no in/out row, saves nothing and returns whatever flag was
        ' loaded.
        If oOP.OPOverFlag > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Function ResetSession(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Clears both session values unconditionally; the handler always returns True.
        Session("LC1") = ""
        Session("LC2") = ""
        Return True
    End Function

    Private Function ShowMoveLC(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim strFromLC As String = ""
        Dim strToLC As String = ""
        Dim rs1, rs2 As Recordset
        Dim b As Boolean
        ' Parameters 1 and 2 are the from and to location codes, trimmed before lookup in
        ' MTLocation.
        strFromLC = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        strToLC = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 2))

        rs1 = G_objService.DB_ExecSelectSQL("Select * from MTLocation where LocationNo='" & Replace(strFromLC, "'", "''") & "'", False)
        rs2 = G_objService.DB_ExecSelectSQL("Select * from MTLocation where LocationNo='" & Replace(strToLC, "'", "''") & "'", False)

        ' Each result is formatted as "code/name"; for example, code A1 whose LocationNameC is
        ' North becomes "A1/North".
        If rs1.EOF = False Then strFromLC = strFromLC & "/" & G_objService.SB_MyTrim(rs1.Fields("LocationNameC").Value) Else strFromLC = ""
        If rs2.EOF = False Then strToLC = strToLC & "/" & G_objService.SB_MyTrim(rs2.Fields("LocationNameC").Value) Else strToLC = ""
        If strFromLC.Length > 0 And strToLC.Length > 0 Then
            b = True
            ' The success base is written first, then FromLC and ToLC are added to the same return
            ' root.
            GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
            AddOneElem(oXMLRet, oRootRet, "FromLC", strFromLC)
            AddOneElem(oXMLRet, oRootRet, "ToLC", strToLC)
        Else
            b = False
        End If
        Return b
    End Function


    Private Function OpMoveLC(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean

    End Function


    Private Function Dochange(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim lngMBLID As Integer
        Dim lngID, i As Integer

        ' Parameter 1 is a comma-separated list of SysBLLog IDs and parameter 2 is the house bill
        ' ID that all of them are matched against.
        Dim str As String = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        lngMBLID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 2))
        Dim objLog As New SysBLLog
        objLog.SetService(G_objService)


        Dim itms As Integer = G_objService.SB_SeperateGetCount(str, ",")
        ' Items are taken from 1 to the count; the function result starts as False and becomes
        ' True only once a log is processed or a message is returned.
        For i = 1 To itms
            lngID = Val(G_objService.SB_SeperateGetItem(str, i, ","))
            Dim strSql As String
            Dim rs As Recordset
            Dim UpdateFlag As Integer, FieldName As String, FieldNameSub As String, DBcaptions As String, ID As String, minid As String
            If objLog.LoadFromDB(lngID) = True Then
                ' The log row is read again as a raw recordset to get the target table, column and
                ' value that the update below needs.
                strSql = "select * from SysBLLog where BLLogID=" & lngID
                rs = G_objService.DB_ExecSelectSQL(strSql, False)
                UpdateFlag = rs.Fields("UpdateFlag").Value
                FieldName = rs.Fields("FieldName").Value
                FieldNameSub = rs.Fields("FieldNameSub").Value
                DBcaptions = rs.Fields("ValueDest").Value
                If rs.EOF = False Then
                    ' A log that is already confirmed ends the whole call with True and a message
                    ' naming its DBCaption; any IDs after it in the list are not processed.
                    If UpdateFlag <> 0 Then
                        Dochange = True
                        GetXmlRetBase(oXMLRet, oRootRet, True, rs.Fields("DBCaption").Value & "该修改条目已确认")
                        Exit Function
                    Else
                        ' Looks for other unconfirmed logs on the same table, column and bill, so
                        ' that competing pending changes to one field are detected.
                        strSql = "Select BLLogID, DBCaption From SysBLLog Where SysBLLog.FieldName ='" & Replace(FieldName, "'", "''") & "' and SysBLLog.FieldNameSub ='" & Replace(FieldNameSub, "'", "''") & "' and SysBLLog.HBLID =" & lngMBLID & " and SysBLLog.UpdateFlag =0  and  SysBLLog.BLLogID <>" & lngID & " "
                        rs = G_objService.DB_ExecSelectSQL(strSql, False)
                        If rs.EOF = False Then
                            ID = rs.Fields("BLLogID").Value

                            strSql = "Select Min(BLLogID) as minid  From SysBLLog Where SysBLLog.FieldName ='" & Replace(FieldName, "'", "''") & "' and SysBLLog.FieldNameSub ='" & Replace(FieldNameSub, "'", "''") & "' and SysBLLog.HBLID =" & lngMBLID & " and SysBLLog.UpdateFlag =0 "
                            rs = G_objService.DB_ExecSelectSQL(strSql, False)
                            minid = rs.Fields("minid").Value
                            ' Confirmation is refused when the first other pending log is the
                            ' oldest one. Example: with logs 5 and 8 pending, confirming 8 finds
                            ' 5, whose ID equals the minimum 5, and is refused; confirming 5 finds
                            ' 8, which is not the minimum, and proceeds.
                            If ID = minid Then
                                Dochange = True
                                GetXmlRetBase(oXMLRet, oRootRet, True, "字段有多条修改历史记录，请按照时间顺序进行确认！")
                                Exit Function
                            End If
                        End If

                    End If

                End If

                ' FieldName is the table and FieldNameSub the column. The join key drops the table
                ' name's first three characters and appends ID, so a table AbcGoods joins on
                ' SvcHBill.GoodsID = AbcGoods.GoodsID. Only the value is quote-escaped, and a
                ' table name shorter than three characters makes Right throw.
                G_objService.DB_ExecUpdateSQL("Update " & FieldName & " set " & FieldNameSub & "='" & Replace(DBcaptions, "'", "''") & "' from " & FieldName & ",SvcHBill where SvcHBill." & Right(FieldName, Len(FieldName) - 3) & "ID=" & FieldName & "." & Right(FieldName, Len(FieldName) - 3) & "ID and SvcHBill.HBillID=" & lngMBLID & "", False)

                ' The log is marked confirmed only after the value is written, with the time and
                ' session parameter 101 as the confirming person.
                objLog.UpdateFlag = 1
                objLog.UpdateDate = Now
                objLog.UpdatePersonNo = G_objService.LG_GetParaStr(101)
                objLog.SaveToDB()
                Dochange = True
            End If
        Next i
    End Function

    Public Function NetBooingStatus(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        NetBooingStatus = False
        Dim lngID As Long
        Dim PreBillStatus As Long
        Dim oPreBill As New SvcPreBill
        oPreBill.SetService(G_objService)

        ' Parameter 1 is a comma-separated list of SvcPreBill IDs and parameter 2 is the requested
        ' status, applied to each bill that loads.
        Dim str As String = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        PreBillStatus = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 2))

        Dim itms As Long = G_objService.SB_SeperateGetCount(str, ",")
        For lngID = 1 To itms
            If oPreBill.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(str, lngID, ","))) = True Then
                Select Case PreBillStatus
                    ' Going back to draft is allowed from status 1, or from status 100 only while
                    ' OrderBillID is -1; any other current status gets a refusal message.
                    Case 0  '草稿
                        If oPreBill.PreBillStatus = 1 Then  '已提交
                            oPreBill.PreBillStatus = 0
                            If oPreBill.SaveToDB() = True Then
                                GetXmlRetBase(oXMLRet, oRootRet, True, "成功设置为草稿状态!")
                            End If
                        ElseIf oPreBill.PreBillStatus = 100 Then  '退关
                            If oPreBill.OrderBillID = -1 Then
                                oPreBill.PreBillStatus = 0
                                If oPreBill.SaveToDB() = True Then
                                    GetXmlRetBase(oXMLRet, oRootRet, True, "成功设置为草稿状态!")
                                End If
                            Else
                                GetXmlRetBase(oXMLRet, oRootRet, True, "已经接受过订舱，不能设置为草稿状态，请重新复制!")
                            End If
                        Else
                            GetXmlRetBase(oXMLRet, oRootRet, True, "当前不能设置为草稿状态!")
                        End If
                    Case 1  '已提交
                        ' Submission is allowed only from draft (0); it also stamps CommitDate and
                        ' sets CommitFlag to 1.
                        If oPreBill.PreBillStatus = 0 Then  '草稿
                            oPreBill.PreBillStatus = 1
                            oPreBill.CommitDate = Now
                            oPreBill.CommitFlag = 1
                            If oPreBill.SaveToDB() = True Then
                                GetXmlRetBase(oXMLRet, oRootRet, True, "成功设置为提交定舱状态!")
                            End If
                        Else
                            GetXmlRetBase(oXMLRet, oRootRet, True, "当前不能设置为提交定舱状态!")
                        End If

                    ' Requests for 10, 15, 20 and 21 match a case but change nothing and add no
                    ' message.
                    Case 10  '定舱成功
                    Case 15  '定舱优先
                    Case 20, 21  '舱位紧张
                    Case 100  '代理退关
                        ' Status 100 is accepted from any current status up to 2. For example, a
                        ' bill at 1 becomes 100, while a bill at 10 is refused.
                        If oPreBill.PreBillStatus <= 2 Then
                            oPreBill.PreBillStatus = 100
                            If oPreBill.SaveToDB() = True Then
                                GetXmlRetBase(oXMLRet, oRootRet, True, "成功设置为退关状态!")
                            End If
                        Else
                            GetXmlRetBase(oXMLRet, oRootRet, True, "已经接受过订舱，当前不能设置为退关状态!")
                        End If
                    Case 101  '客户拒绝订舱
                        ' Status 101 is allowed only from status 1.
                        If oPreBill.PreBillStatus = 1 Then  '已提交
                            oPreBill.PreBillStatus = 101
                            If oPreBill.SaveToDB() = True Then
                                GetXmlRetBase(oXMLRet, oRootRet, True, "成功设置为拒绝订舱状态!")
                            End If
                        Else
                            GetXmlRetBase(oXMLRet, oRootRet, True, "已经接受过订舱，当前不能设置为拒绝订舱状态!")
                        End If
                    Case 1000 '订舱模板
                        ' Cases 1000 and 1001 leave PreBillStatus unchanged and set VslDisSchID to
                        ' 1 or -1 whatever the bill's current status is.
                        oPreBill.VslDisSchID = 1
                        If oPreBill.SaveToDB() = True Then
                            GetXmlRetBase(oXMLRet, oRootRet, True, "成功设置为订舱模板!")
                        End If
                    Case 1001 '取消订舱模板
                        oPreBill.VslDisSchID = -1
                        If oPreBill.SaveToDB() = True Then
                            GetXmlRetBase(oXMLRet, oRootRet, True, "成功取消订舱模板!")
                        End If

                End Select
            End If
        Next lngID
        ' Always returns True; per-bill outcomes are reported only through the messages written to
        ' the return XML.
        Return True
    End Function

    Private Function C2CDirectSelect(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim strInfo As String = String.Empty
        Dim objB2C As New Fennoza.AWB2C.B2CExpress
        objB2C.SetService(G_objService)
        strInfo = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))

    End Function

    Private Function EditB2CStockType(oXMLPara As System.Xml.XmlDocument, oRootPara As System.Xml.XmlElement, oXMLRet As System.Xml.XmlDocument, oRootRet As System.Xml.XmlElement) As Boolean
        Dim strInfo As String = String.Empty
        ' Parameter 1 is a comma-separated list of ExpressIDs; the whole batch is checked before
        ' any order is changed.
        strInfo = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim rsTemp As Recordset
        ' Starting the filter with "1 <> 1" lets each ID be appended as "or ExpressID = n". For
        ' example, "3,7" gives "(1 <> 1 or ExpressID = 3 or ExpressID = 7 ) And B2CStockType = 1",
        ' and an empty list counts 0.
        Dim strSQL As String = "Select Count(1) From B2CExpress Where (1 <> 1 "
        Dim strSQLQuery As String = "Select Count(1) From B2CExpress Where (1 <> 1 "
        Dim iCheckCount As Integer = 0
        Dim UpdateID As Integer = 0
        ' Items are taken from 0 to the count minus 1, and each one is converted to Integer by
        ' assignment.
        For k = 0 To G_objService.SB_SeperateGetCount(strInfo, ",") - 1
            UpdateID = G_objService.SB_SeperateGetItem(strInfo, k, ",")
            strSQL = strSQL & " or ExpressID = " & UpdateID
            strSQLQuery = strSQLQuery & " or ExpressID = " & UpdateID
        Next
        strSQL = strSQL & " ) And B2CStockType = 1"
        strSQLQuery = strSQLQuery & " ) And B2CStatus >= 1"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        iCheckCount = 0
        If rsTemp.EOF = False Then
            iCheckCount = G_objService.SB_MyVal(rsTemp.Fields(0).Value)
        End If

        ' The batch is refused if any selected order already has B2CStockType 1.
        If iCheckCount > 0 Then
            m_strErrorMsg = "所选单子中已存在空包单子，不能执行空包修改"
            Return False
        End If

        rsTemp = G_objService.DB_ExecSelectSQL(strSQLQuery, False)
        If rsTemp.EOF = False Then
            iCheckCount = G_objService.SB_MyVal(rsTemp.Fields(0).Value)
        End If

        ' The batch is also refused if any selected order has B2CStatus of 1 or more.
        If iCheckCount > 0 Then
            m_strErrorMsg = "所选单子中有不能修改的的存在,不能执行空包修改"
            Return False
        End If
        Dim objB2c As Fennoza.AWB2C.B2CExpress
        For i = 0 To G_objService.SB_SeperateGetCount(strInfo, ",") - 1
            Dim lngID As Integer = G_objService.SB_SeperateGetItem(strInfo, i, ",")
            objB2c = New Fennoza.AWB2C.B2CExpress
            objB2c.SetService(G_objService)
            If objB2c.LoadFromDB(lngID) = True Then
                objB2c.B2CStockType = 1
                ' Each order is saved as stock type 1 and then its WMSOutPreItem rows are deleted;
                ' if the delete fails, the type is set back to 0. Orders handled earlier in the
                ' batch stay changed.
                If objB2c.SaveToDB() = True Then
                    Dim strDelete As String = "Delete From WMSOutPreItem Where ExpressID = " & lngID        '删除正单单子
                    Dim bDelete As Boolean = False
                    bDelete = G_objService.DB_ExecUpdateSQL(strDelete, False)
                    If bDelete = False Then
                        objB2c.B2CStockType = 0
                        objB2c.SaveToDB()
                        ' For batches of more than one order, the message adds that the remaining
                        ' orders were not processed.
                        If G_objService.SB_SeperateGetCount(strInfo, ",") > 1 Then
                            m_strErrorMsg = "空包修改失败，已终止后续修改"
                        Else
                            m_strErrorMsg = "空包修改失败"
                        End If
                        Return False
                    End If
                Else
                    If G_objService.SB_SeperateGetCount(strInfo, ",") > 1 Then
                        m_strErrorMsg = objB2c.ErrorMessage & ",已终止后续修改"
                    Else
                        m_strErrorMsg = objB2c.ErrorMessage
                    End If
                    Return False
                End If
            Else
                m_strErrorMsg = objB2c.ErrorMessage
                Return False
            End If
        Next

        ' The success element is added only after every order in the list has been saved and its
        ' rows deleted.
        AddOneElem(oXMLRet, oRootRet, "succeed", "修改空包成功")
        Return True
    End Function

    Private Function EditB2CType(oXMLPara As System.Xml.XmlDocument, oRootPara As System.Xml.XmlElement, oXMLRet As System.Xml.XmlDocument, oRootRet As System.Xml.XmlElement) As Boolean
        Dim strInfo As String = String.Empty            '考虑批量处理需要
        Dim iCount As Integer = 0
        Dim iCheckCount As Integer = 0
        ' Parameter 1 is a comma-separated list of ExpressIDs to void, counted once and reused for
        ' both the check and the update loop.
        strInfo = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        iCount = G_objService.SB_SeperateGetCount(strInfo, ",")
        Dim iDeleteCount As Integer = 0
        ' Uses the same "1 <> 1" prefix pattern to count selected orders already at B2CType 3; any
        ' such order refuses the whole batch.
        Dim strDelete As String = "Select Count(1) From B2CExpress Where (1 <> 1 "
        For i As Integer = 0 To iCount - 1
            Dim UpdateID As Integer = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strInfo, i, ","))
            strDelete = strDelete & " Or ExpressID = " & UpdateID
        Next
        strDelete = strDelete & " ) And B2CType = 3 "
        Dim rsTemp As Recordset = G_objService.DB_ExecSelectSQL(strDelete, False)
        iCheckCount = G_objService.SB_MyVal(rsTemp.Fields(0).Value)
        If iCheckCount > 0 Then
            m_strErrorMsg = "选中单子中存在已作废单子，不能执行作废单子"
            Return False
        End If

        ' Each order is loaded and saved with B2CType 3 in list order; the first load or save
        ' failure returns False, and orders already saved stay voided.
        For i As Integer = 0 To iCount - 1
            Dim iTemp As Integer = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strInfo, i, ","))
            Dim objC2c As New Fennoza.AWB2C.B2CExpress
            objC2c.SetService(G_objService)
            If objC2c.LoadFromDB(iTemp) = True Then
                objC2c.B2CType = 3
                If objC2c.SaveToDB() = False Then
                    If iCount > 1 Then
                        m_strErrorMsg = objC2c.ErrorMessage & ",已终止后续操作"
                    Else
                        m_strErrorMsg = objC2c.ErrorMessage
                    End If
                    Return False
                End If
            Else
                If iCount > 1 Then
                    m_strErrorMsg = objC2c.ErrorMessage & ",已终止后续操作"
                Else
                    m_strErrorMsg = objC2c.ErrorMessage
                End If
                Return False
            End If
        Next

        ' The success element is added only after every listed order has been saved as voided.
        AddOneElem(oXMLRet, oRootRet, "Succeed", "作废订单成功")
        Return True
    End Function

    Private Function AddInventoryPalletDtl(oXMLPara As System.Xml.XmlDocument, oRootPara As System.Xml.XmlElement, oXMLRet As System.Xml.XmlDocument, oRootRet As System.Xml.XmlElement) As Boolean

    End Function

#Region "流水号生成函数"
    ''' <summary>
    ''' [库存盘点]生成流水号
    ''' </summary>
    Private Function SysMakeFlowNo(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim lFlowNoCateID As Integer
        ' Parameter 1 is the flow number category; a positive category returns the
        ' FL_GenerateFlowNo result as FlowCode, while zero or less returns False and adds nothing
        ' to the return XML.
        lFlowNoCateID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        If lFlowNoCateID > 0 Then
            GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
            AddOneElem(oXMLRet, oRootRet, "FlowCode", G_objService.FL_GenerateFlowNo(lFlowNoCateID, ""))
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "盘点系列操作"

    Private Function AllPutBox(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim iGoodsID As Integer = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim iEntryPLID As Integer = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 2))
        Dim iCountID As Integer = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 3))

    End Function
#End Region

End Class
