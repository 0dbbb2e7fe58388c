' Builds an XML interchange document of receivable vouchers and returns it as text.
' ExU8_oughtreceive looks up the department, sets the output file name through its ByRef argument
' and puts the attributes on a root element. It then passes each voucher ID from the
' comma-separated list to MakeEDIVoucher, which loads the voucher and its fee lines and adds a
' header and a body under the shared root. XMLMakeItem and XMLMakeAttri create every element and
' attribute from the one XmlDocument passed down, so all nodes belong to that document. The root
' is attached to the document only after all vouchers are added and after the processing
' instruction.
Option Strict Off
Option Explicit On
Imports ObsaViaMain
Imports System.Xml

Module modExToU8

    '================================================
    '* 描述：应收挂帐单---将挂帐单导入到外部系统
    '* 参数：lBType:B,C,D,E  1:挂帐  2:调帐
    '*       strVoucherIDs:单据ID串
    '*       strDepartmentNo:部门名称
    '*       strFileName:文件名
    '================================================
    Function ExU8_oughtreceive(ByVal strVoucherIDs As String, ByVal strDepartmentNo As String, ByVal lBType As Integer, ByRef strFileName As String) As String
        Dim i As Integer
        Dim oRoot As XmlNode
        Dim xmlDoc As New XmlDocument
        Dim RsTmp As New ADODB.Recordset
        Dim oFinVFee As New FinVoucherFee
        Dim strSQL1 As String
        Dim strTmp As String
        Dim j As Integer
        Dim strStanderCode As String
        Dim strLayer As String
        Dim strSubLayer As String

        oFinVFee.SetService(G_objService)

        strLayer = ""
        If strLayer.Length > 0 Then
            strLayer = " And (" + Microsoft.VisualBasic.Right(strLayer, strLayer.Length - 3) + ")"
        End If
        strSQL1 = "Select VoucherFeeID From FinVoucherFee,FinVoucher Where FinVoucherFee.VoucherID=FinVoucher.VoucherID"
        strSQL1 = strSQL1 & strLayer

        ' Apostrophes in the department number are doubled so the value fits inside the quoted SQL
        ' literal. The row found here supplies StandarCode for the file name.
        RsTmp = G_objService.DB_ExecSelectSQL("Select * From MTDepartMent Where DepartMentNo = '" + Replace(strDepartmentNo, "'", "''") + "'", False)

        ' With no matching department the function returns Nothing and leaves strFileName as the
        ' caller passed it.
        If RsTmp.EOF = True Then Exit Function

        strStanderCode = G_objService.SB_MyTrim(RsTmp.Fields("StandarCode").Value)
        ' The name is "MBS", then the trimmed StandarCode, then "AR", then a 14-digit
        ' yyyyMMddHHmmss timestamp, then ".xml". For example, code "A1" gives "MBSA1AR" followed
        ' by the timestamp and ".xml".
        strFileName = "MBS" & G_objService.SB_MyTrim(RsTmp.Fields("StandarCode").Value) & "AR" & Date.Now.ToString("yyyyMMddHHmmss") & ".xml"

        ' The root stays detached from xmlDoc while its attributes and voucher children are added;
        ' it is appended once, at the end.
        oRoot = xmlDoc.CreateNode(XmlNodeType.Element, "ufinterface", "")
        Call XMLMakeAttri(xmlDoc, oRoot, "sender", "99")
        Call XMLMakeAttri(xmlDoc, oRoot, "receiver", "u8")
        Call XMLMakeAttri(xmlDoc, oRoot, "roottag", "oughtreceive")
        Call XMLMakeAttri(xmlDoc, oRoot, "docid", Date.Now.ToString("yyyyMMddHHmmss"))
        Call XMLMakeAttri(xmlDoc, oRoot, "proc", "query")
        Call XMLMakeAttri(xmlDoc, oRoot, "codeexchanged", "N")
        Call XMLMakeAttri(xmlDoc, oRoot, "exportneedexch", "N")


        ' Items are counted from 1 and each is turned into a number by SB_MyVal. For example,
        ' "12,15" makes two calls, with IDs 12 and 15. A voucher that fails to load adds nothing,
        ' and its False result is ignored here.
        For i = 1 To G_objService.SB_SeperateGetCount(strVoucherIDs, ",")
            j = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strVoucherIDs, i, ","))
            Call MakeEDIVoucher(j, strDepartmentNo, xmlDoc, oRoot)
        Next
        ' The processing instruction is added before the root so it comes first in InnerXml.
        xmlDoc.AppendChild(xmlDoc.CreateProcessingInstruction("xml", "version=""1.0"" encoding=""gb2312"""))
        xmlDoc.AppendChild(oRoot)


        ExU8_oughtreceive = xmlDoc.InnerXml

    End Function

    ''' <summary>
    ''' Appends one oughtreceive element under oRoot, holding a header and a body of entry elements.
    ''' Returns True when the voucher is written, and the default False when it can't be loaded, in
    ''' which case nothing is added.
    ''' </summary>
    Private Function MakeEDIVoucher(ByVal lVoucherID As Integer, ByVal strDepCode As String, ByVal oXML As System.Xml.XmlDocument, ByVal oRoot As XmlNode) As Boolean
        Dim strCode As String
        Dim oRoot1 As XmlNode
        Dim oRoot2 As XmlNode
        Dim oRoot3 As XmlNode
        Dim oRoot4 As XmlNode

        Dim lFeeID As Integer

        Dim strValue As String
        Dim strSQL As String
        Dim RsTmp As New ADODB.Recordset
        Dim oFin As New ObsaViaMain.FinVoucher
        Dim oFeeObj As New ObsaViaMain.FinVoucherFee

        oFin.SetService(G_objService)
        oFeeObj.SetService(G_objService)

        If oFin.LoadFromDB(lVoucherID) = False Then Exit Function

        ' XMLMakeItem already appends each new node to its parent, so oRoot1, oRoot2 and oRoot3
        ' are in the tree as soon as they are made.
        oRoot1 = XMLMakeItem(oXML, oRoot, "oughtreceive", "")

        '* 表头数据
        oRoot2 = XMLMakeItem(oXML, oRoot1, "header", "")

        ' The header id is the voucher ID as text; each entry repeats this value in headid to
        ' point back to its header.
        strValue = G_objService.SB_MyTrim(oFin.VoucherID)
        Call XMLMakeItem(oXML, oRoot2, "id", strValue)
        Call XMLMakeItem(oXML, oRoot2, "vouchertype", "R0")
        Call XMLMakeItem(oXML, oRoot2, "code", G_objService.SB_MyTrim(oFin.VoucherCode))
        Call XMLMakeItem(oXML, oRoot2, "relatevouchercode", "")
        Call XMLMakeItem(oXML, oRoot2, "date", Format(oFin.VoucherDate, "yyyy-MM-dd"))
        Call XMLMakeItem(oXML, oRoot2, "cust_vendor_code", oFin.VoucherObjNo)
        Call XMLMakeItem(oXML, oRoot2, "deptcode", strDepCode)
        ' personcode and operator are both resolved from MakingPersonNo through the users table.
        Call XMLMakeItem(oXML, oRoot2, "personcode", G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTUsers, oFin.MakingPersonNo))
        Call XMLMakeItem(oXML, oRoot2, "item_classcode", "")
        Call XMLMakeItem(oXML, oRoot2, "item_code", "")

        Dim strTmp As String
        ' The digest puts three lines together, joined by CRLF: the fee object's text, the
        ' sub-voucher code and the voucher note.
        strTmp = G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTFeeObject, oFin.VoucherObjNo)
        strTmp = strTmp & vbCrLf & oFin.SubVoucherCode
        strTmp = strTmp & vbCrLf & oFin.VoucherNote
        Call XMLMakeItem(oXML, oRoot2, "digest", strTmp)
        Call XMLMakeItem(oXML, oRoot2, "subjectcode", "")

        ' Type 0 writes RMB at rate 1, and type 1 writes USD at the voucher's exchange rate. Any
        ' other value writes neither element.
        Select Case oFin.VInitCurrType
            Case 0
                Call XMLMakeItem(oXML, oRoot2, "currency_name", "人民币")
                Call XMLMakeItem(oXML, oRoot2, "currency_rate", "1")
            Case 1
                Call XMLMakeItem(oXML, oRoot2, "currency_name", "美元")
                Call XMLMakeItem(oXML, oRoot2, "currency_rate", oFin.USDExchangRate)
        End Select

        ' The pattern keeps at least one integer digit and two decimals: 1234.5 becomes "1234.50"
        ' and 0.456 becomes "0.46". Header amounts keep their sign, but entry amounts do not.
        Call XMLMakeItem(oXML, oRoot2, "natamount", Format(oFin.VInitFeeAmount, "########0.00"))
        ' Only a VCdtDbtType of 0 gives "0"; every other value gives "1".
        If oFin.VCdtDbtType = 0 Then
            Call XMLMakeItem(oXML, oRoot2, "bdebitcredit", "0")
        Else
            Call XMLMakeItem(oXML, oRoot2, "bdebitcredit", "1")
        End If
        Call XMLMakeItem(oXML, oRoot2, "amount", Format(oFin.VPayMakeAmount, "########0.00"))
        Call XMLMakeItem(oXML, oRoot2, "paycondition_code", "")
        Call XMLMakeItem(oXML, oRoot2, "operator", G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTUsers, oFin.MakingPersonNo))
        Call XMLMakeItem(oXML, oRoot2, "flag", "AR")
        Call XMLMakeItem(oXML, oRoot2, "quantity", "0")

        Call XMLMakeItem(oXML, oRoot2, "define1", "")
        Call XMLMakeItem(oXML, oRoot2, "define2", "")
        Call XMLMakeItem(oXML, oRoot2, "define3", "")
        Call XMLMakeItem(oXML, oRoot2, "define4", "")
        Call XMLMakeItem(oXML, oRoot2, "define5", "")
        Call XMLMakeItem(oXML, oRoot2, "define6", "")
        Call XMLMakeItem(oXML, oRoot2, "define7", "")
        Call XMLMakeItem(oXML, oRoot2, "define8", "")
        Call XMLMakeItem(oXML, oRoot2, "define9", "")
        Call XMLMakeItem(oXML, oRoot2, "define10", "")
        Call XMLMakeItem(oXML, oRoot2, "define11", "")
        Call XMLMakeItem(oXML, oRoot2, "define12", "")
        Call XMLMakeItem(oXML, oRoot2, "define13", "")
        Call XMLMakeItem(oXML, oRoot2, "define14", "")
        Call XMLMakeItem(oXML, oRoot2, "define15", "")
        Call XMLMakeItem(oXML, oRoot2, "define16", "")
        Call XMLMakeItem(oXML, oRoot2, "startflag", "0")

        '数据体
        oRoot3 = XMLMakeItem(oXML, oRoot1, "body", "")

        '* 科目
        strSQL = "Select VoucherFeeID From FinVoucherFee Where VoucherID=" + CType(lVoucherID, String)
        ' Fee lines are read in whatever order the query returns them, and each line becomes one
        ' entry.
        RsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do Until RsTmp.EOF
            ' The entry is created before its fee line is loaded, so a line that fails to load
            ' still leaves an empty entry in the body.
            oRoot4 = XMLMakeItem(oXML, oRoot3, "entry", "")
            lFeeID = G_objService.SB_MyVal(RsTmp.Fields("VoucherFeeID").Value)
            If oFeeObj.LoadFromDB(lFeeID) = True Then
                Call XMLMakeItem(oXML, oRoot4, "headid", G_objService.SB_MyTrim(oFeeObj.VoucherID))
                Call XMLMakeItem(oXML, oRoot4, "cust_vendor_code", oFeeObj.FeeObjectNo)
                Call XMLMakeItem(oXML, oRoot4, "deptcode", strDepCode)
                Call XMLMakeItem(oXML, oRoot4, "personcode", G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTUsers, oFeeObj.MakingPersonNo))
                Call XMLMakeItem(oXML, oRoot4, "item_classcode", "")
                Call XMLMakeItem(oXML, oRoot4, "item_code", "")
                strTmp = G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTFeeObject, oFeeObj.FeeObjectNo)
                strTmp = strTmp & vbCrLf & oFeeObj.RefCode & "  " & oFeeObj.FentryCode
                Call XMLMakeItem(oXML, oRoot4, "digest", strTmp)
                Call XMLMakeItem(oXML, oRoot4, "subjectcode", oFeeObj.FinFeeTypeNo)
                Select Case oFeeObj.CurrencyType
                    Case 0
                        Call XMLMakeItem(oXML, oRoot4, "currency_name", "人民币")
                        Call XMLMakeItem(oXML, oRoot4, "currency_rate", "1")
                    Case 1
                        Call XMLMakeItem(oXML, oRoot4, "currency_name", "美元")
                        Call XMLMakeItem(oXML, oRoot4, "currency_rate", oFeeObj.VouExchRate)
                End Select
                ' Entry amounts are written as absolute values, and the direction goes in
                ' bdebitcredit. A nonzero credit fee marks a credit and uses the credit amount;
                ' otherwise the debit amount is used. For example, credit -50 and debit 0 give "1"
                ' and "50.00".
                Call XMLMakeItem(oXML, oRoot4, "amount", Format(Math.Abs(oFeeObj.FeeAmount), "########0.00"))

                If oFeeObj.VouCreditFee <> 0 Then
                    Call XMLMakeItem(oXML, oRoot4, "bdebitcredit", "1")
                    Call XMLMakeItem(oXML, oRoot4, "natamount", Format(Math.Abs(oFeeObj.VouCreditFee), "########0.00"))
                Else
                    Call XMLMakeItem(oXML, oRoot4, "bdebitcredit", "0")
                    Call XMLMakeItem(oXML, oRoot4, "natamount", Format(Math.Abs(oFeeObj.VouDebitFee), "########0.00"))
                End If

            End If
            ' AppendChild on a node that is already a child moves it to the end of the parent;
            ' oRoot4 is already last, so the order does not change.
            oRoot3.AppendChild(oRoot4)
            RsTmp.MoveNext()
        Loop

        ' Appending again moves header, then body, to the end of oRoot1, which keeps header before
        ' body, and leaves this voucher as the last child of oRoot.
        oRoot1.AppendChild(oRoot2)
        oRoot1.AppendChild(oRoot3)
        oRoot.AppendChild(oRoot1)

        MakeEDIVoucher = True
    End Function

    ''' <summary>
    ''' Creates a child under oFather and returns it. An empty value gives a bare element with no
    ''' text, used as a container for later children. A non-empty value gives an element whose
    ''' InnerText is the value; XmlDocument escapes that text when it is written. Both objects are
    ''' built on each call, but only one is appended.
    ''' </summary>
    Private Function XMLMakeItem(ByVal oXML As XmlDocument, ByVal oFather As XmlNode, ByVal strNodeName As String, ByVal strValue As String) As XmlNode
        Dim oNewNode As XmlNode
        Dim oNewElement As XmlElement
        oNewNode = oXML.CreateNode(XmlNodeType.Element, strNodeName, strValue)
        oNewElement = oXML.CreateElement(strNodeName)
        oNewElement.InnerText = strValue

        If Len(strValue) = 0 Then
            Call oFather.AppendChild(oNewNode)
            XMLMakeItem = oNewNode
        Else
            Call oFather.AppendChild(oNewElement)
            XMLMakeItem = oNewElement
        End If

    End Function

    ''' <summary>
    ''' Sets an attribute on oFather through the shared document, so the attribute belongs to the
    ''' same XmlDocument as the element.
    ''' </summary>
    Private Function XMLMakeAttri(ByVal oXML As XmlDocument, ByVal oFather As XmlNode, ByVal strAttriName As String, ByVal strValue As String) As XmlAttribute
        Dim oNewAttri As XmlAttribute
        oNewAttri = oXML.CreateAttribute(strAttriName)
        oNewAttri.Value = strValue
        Call oFather.Attributes.Append(oNewAttri)
        XMLMakeAttri = oNewAttri

    End Function


End Module
