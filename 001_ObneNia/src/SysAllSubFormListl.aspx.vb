''' <summary>
''' Configures Ctllistview1 during Load from request parameters. Some values are fetched from Redis
''' when a key parameter is given, and the rest come from the query string or the wider request. For
''' certain numeric FormIndex values it builds an extra SQL filter from database lookups or supplied
''' keys. That filter is merged with the decoded AttSQL through SB_AddSQLString, except for one form
''' type whose filter replaces everything. SetParaArr fills BtnPara from a comma list. BuildKeyList
''' turns a key list into quoted SQL literals. m_bCheckLogin is cleared in both PreInit and Load.
''' </summary>
Public Class SysAllSubFormListl
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Holds the MsgBar request value; a positive value switches the message bar on.
    ''' </summary>
    Protected lMsg As Integer = 0
    Protected lRefreshTop As Integer = 0
    ''' <summary>
    ''' Receives the numeric value of the SType query parameter, stored as text; it stays "0" until
    ''' Load assigns it.
    ''' </summary>
    Public SType As String = "0"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strPrimaryKey As String
        Dim nType As Integer
        Dim nFormSerial As Integer
        Dim nMatchIdx As Integer
        Dim nHeigth As Integer
        Dim nLock As Integer
        Dim strParaArr As String
        Dim nChkBox As Integer
        Dim nChkAll As Integer
        Dim strAttSQL As String

        Dim strInvoiceID As String = ""
        Dim strAddSQL As String = ""
        strPrimaryKey = Request.QueryString("PrimaryKey")
        m_bCheckLogin = False

        nType = G_objService.SB_MyVal(Request.QueryString("FormIndex"))
        SType = G_objService.SB_MyVal(Request.QueryString("SType"))
        If nType > 0 Then
            Ctllistview1.FormIndex = nType
        End If
        ' MsgBar is read from Request rather than Request.QueryString, so a form or cookie value
        ' with that name counts too; a positive value shows the bar at a fixed height of 25.
        lMsg = G_objService.SB_MyVal(Request("MsgBar"))
        If lMsg > 0 Then
            Ctllistview1.MsgBarShowType = 1
            Ctllistview1.MsgBarHeight = 25
        End If
        ' An IsRun longer than ten characters after trimming counts as running without being
        ' parsed; shorter values are parsed, and zero or less turns Running off.
        If G_objService.SB_MyTrim(Request.QueryString("IsRun")).Trim.Length > 10 Then
            nFormSerial = 1
        Else
            nFormSerial = G_objService.SB_MyVal(Request.QueryString("IsRun"))
        End If
        If nFormSerial <= 0 Then
            Ctllistview1.Running = False
        End If
        nMatchIdx = G_objService.SB_MyVal(Request.QueryString("MatchIndex"))
        If nMatchIdx > 0 Then
            Ctllistview1.MatchIdx = nMatchIdx
        End If
        nHeigth = G_objService.SB_MyVal(Request.QueryString("Height"))
        If nHeigth > 0 Then
            Ctllistview1.FormHeight = nHeigth
        End If
        nLock = G_objService.SB_MyVal(Request.QueryString("Lock"))
        If nLock > 0 Then
            Ctllistview1.Locked = True
        End If
        strParaArr = G_objService.SB_MyTrim(Request.QueryString("ParaArr"))
        ' A RedisKeyPara takes precedence over ParaArr: the text is fetched from Redis under
        ' SubAllFormList:<key>, and if that comes back empty the query-string ParaArr is not used
        ' at all.
        Dim strParaArrKey As String = G_objService.SB_MyTrim(Request.QueryString("RedisKeyPara"))
        If strParaArrKey.Length > 0 Then
            strParaArr = G_objService.Redis_DataStringGet("SubAllFormList:" & strParaArrKey, StackExchange.Redis.CommandFlags.None)
            If strParaArr.Length > 0 Then
                SetParaArr(strParaArr)
            End If
        Else
            If strParaArr.Length > 0 Then
                SetParaArr(strParaArr)
            End If
        End If
        nChkBox = G_objService.SB_MyVal(Request.QueryString("ChkBox"))
        If nChkBox > 0 Then
            Ctllistview1.IsCheckBox = True
        End If
        Dim strkeyheader As String = "Sys:User:FormList:" & nType & ":" & G_objService.LG_GetParaStr(101)
        nChkAll = G_objService.SB_MyVal(Request.QueryString("ChkAll"))
        If nChkAll > 0 Then
            Ctllistview1.IsCheckAll = True
        End If
        Dim strTransKey As String


        strInvoiceID = G_objService.SB_MyTrim(Request("InvoiceID"))
        strAddSQL = String.Empty

        ' Within this branch AttSQL is a local comma-separated list of OrderFeeID values, gathered
        ' in turn from Redis, the invoice, the check note and the statement.
        If nType = 401024 Then
            '立账汇总表----立账记录

            Dim StatementID As String
            Dim CheckNoteID As String
            Dim OFeeIDs As String
            strTransKey = G_objService.SB_MyTrim(Request("TransKey"))
            StatementID = G_objService.SB_MyTrim(Request("strStatementID"))
            Dim AttSQL As String = String.Empty
            Dim sSql As String

            If strTransKey.Length > 0 Then
                ' The Redis value stored under TransKey:<key> becomes the starting list of fee
                ' IDs.
                AttSQL = G_objService.Redis_DataStringGet("TransKey:" & strTransKey, StackExchange.Redis.CommandFlags.None)
            End If
            If strInvoiceID.Length > 0 Then
                ' Single quotes in the invoice ID are doubled so it stays inside its SQL string
                ' literal.
                sSql = "select SvcOrderFee.OrderFeeID from SvcOrderFee left join SvcAccount on SvcAccount .AccountID =SvcOrderFee .AccountID " &
                        " left join SvcInvoice on SvcInvoice .InvoiceID =SvcAccount .InvoID where  SvcInvoice.InvoiceID  ='" & strInvoiceID.Replace("'", "''") & "'"
                Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable(sSql, False)
                For Each dr As DataRow In dt.Rows
                    ' Each row appends its OrderFeeID with a comma before every ID but the first,
                    ' e.g. rows 12 and 34 on an empty list give "12,34".
                    AttSQL = AttSQL & IIf(AttSQL.Length = 0, dr("OrderFeeID").ToString(),
                        "," & dr("OrderFeeID").ToString())
                Next
            End If

            CheckNoteID = G_objService.SB_MyTrim(Request("CheckNoteID"))
            OFeeIDs = G_objService.SB_MyTrim(Request("OFeeIDs"))

            If CheckNoteID.Length > 0 Then
                If OFeeIDs.Length > 0 Then
                Else
                    Dim strSQL As String = ""
                    strSQL = " select SvcOrderFee.OrderFeeID from SvcCheckNote "
                    strSQL = strSQL & " inner join SvcCheckNoteDetail on SvcCheckNoteDetail.CheckNoteID = SvcCheckNote.CheckNoteID"
                    strSQL = strSQL & " inner join SvcAccount on SvcAccount.AccountID = SvcCheckNoteDetail.AccountID "
                    strSQL = strSQL & " inner join SvcOrderFee on SvcAccount.AccountID = SvcOrderFee.AccountID "
                    strSQL = strSQL & " where SvcCheckNote.CheckNoteID ='" & CheckNoteID.Replace("'", "''") & "' "
                    Dim dt As DataTable
                    dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                    For Each dr As DataRow In dt.Rows
                        AttSQL = AttSQL & IIf(AttSQL.Length = 0, dr("OrderFeeID").ToString(),
                                                     "," & dr("OrderFeeID").ToString())
                    Next
                End If
            End If

            If StatementID.Length > 0 Then
                If OFeeIDs.Length > 0 Then
                Else
                    Dim strSQL As String = ""
                    strSQL = strSQL & " select SvcOrderFee.OrderFeeID from FinStatement "
                    strSQL = strSQL & " left join SvcCheckNote on FinStatement .StatementID =SvcCheckNote .StatementID "
                    strSQL = strSQL & " left join SvcCheckNoteDetail on SvcCheckNote .CheckNoteID =SvcCheckNoteDetail .CheckNoteID "
                    strSQL = strSQL & " left join SvcAccount on SvcCheckNoteDetail .AccountID = SvcAccount .AccountID "
                    strSQL = strSQL & " left join SvcInvoice on SvcAccount .InvoID =SvcInvoice .InvoiceID "
                    strSQL = strSQL & " left join SvcOrderFee on SvcAccount .AccountID =SvcOrderFee .AccountID "
                    strSQL = strSQL & " where FinStatement .StatementID ='" & StatementID.Replace("'", "''") & "' "
                    ' Only accounts whose left-joined invoice is missing contribute, so fees
                    ' already invoiced are left out of the statement's list.
                    strSQL = strSQL & " And SvcInvoice .InvoiceID Is Null "
                    Dim dt As DataTable
                    dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                    For Each dr As DataRow In dt.Rows
                        AttSQL = AttSQL & IIf(AttSQL.Length = 0, dr("OrderFeeID").ToString(),
                                                     "," & dr("OrderFeeID").ToString())
                    Next
                End If
            End If

            ' With none of the four sources supplied, the list is set not to run.
            If strTransKey.Length = 0 And CheckNoteID.Length = 0 And strInvoiceID.Length = 0 And StatementID.Length = 0 Then
                Ctllistview1.Running = False
            End If

            If AttSQL.Length > 0 Then
                ' The comma list becomes a quoted IN list, e.g. "12,34" gives in ('12','34').
                strAddSQL = " And SvcOrderFee.OrderFeeID<>''  And SvcOrderFee.OrderFeeID in ('" & AttSQL.Replace(",", "','") & "')"

            Else
                ' With no fee IDs found, the filter falls back to matching the account's invoice
                ' ID, which is empty when no InvoiceID was passed.
                strAddSQL = " And SVCACCOUNT.INVOID='" & strInvoiceID.Replace("'", "''") & "'"
            End If
        Else
            If nType = 9000111 Then
                ' The PrimaryKey list becomes quoted literals through BuildKeyList, and only
                ' accounts with INVOID at or below zero are kept.
                strAddSQL = " and SvcInvoice.InvoiceID in(" & BuildKeyList(strPrimaryKey) & ") and svcaccount.INVOID<=0"
            End If

        End If
        strAttSQL = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim strAttSQLKey As String = G_objService.SB_MyTrim(Request.QueryString("RedisKeyAttSQL"))
        ' A RedisKeyAttSQL replaces the query-string AttSQL with the Redis value; either way the
        ' text is then Base64-decoded and URL-decoded.
        If strAttSQLKey.Length > 0 Then
            strAttSQL = G_objService.Redis_DataStringGet("SubAllFormList:" & strAttSQLKey, StackExchange.Redis.CommandFlags.None)
        End If
        If strAttSQL.Length > 0 Then
            strAttSQL = G_objService.SB_Base64Decode(strAttSQL)
            strAttSQL = System.Web.HttpUtility.UrlDecode(strAttSQL)

        End If
        ' The decoded AttSQL and the branch filter built above are joined by SB_AddSQLString into
        ' the control's filter.
        Ctllistview1.AttSQL = G_objService.SB_AddSQLString(strAttSQL, strAddSQL)
        ' For this form type the combined filter is discarded and replaced by a ConBillID match;
        ' the ID passes through SB_MyVal before being quoted.
        If nType = 1011307 Then

            strAttSQL = " And SvcConBillTrace.ConBillID='" & G_objService.SB_MyVal(Request.QueryString("ConBillID")) & "'"
            Ctllistview1.AttSQL = strAttSQL
        End If
        PrvCheck()

    End Sub

    ''' <summary>
    ''' Decodes Base64 and then URL encoding, splits on commas and copies non-empty items into
    ''' BtnPara by position, stopping after ten items; e.g. twelve items fill slots 0 to 9 and drop
    ''' the last two.
    ''' </summary>
    Private Sub SetParaArr(ByVal strParaArr As String)

        Dim i, iCount As Integer
        Dim strPara As String


        If strParaArr.Length > 0 Then
            strParaArr = G_objService.SB_Base64Decode(strParaArr)
            strParaArr = System.Web.HttpUtility.UrlDecode(strParaArr)

            iCount = G_objService.SB_SeperateGetCount(strParaArr, ",")
            For i = 1 To iCount
                If i > 10 Then
                    Return
                End If
                strPara = G_objService.SB_SeperateGetItem(strParaArr, i, ",")
                If strPara.Length > 0 Then
                    Ctllistview1.BtnPara(i - 1) = strPara
                End If
            Next
        End If
    End Sub

    Private Sub PrvCheck()


    End Sub

    ''' <summary>
    ''' Builds the body of a SQL IN list from a comma-separated key string. Each key is stripped of
    ''' spaces and surrounding single quotes, its inner quotes are doubled, and the result is
    ''' quoted; e.g. " a ,'b',,x'y" gives 'a','b','x''y'. Input with no usable keys returns '', so
    ''' the IN clause stays valid and matches only empty IDs.
    ''' </summary>
    Private Function BuildKeyList(ByVal strKeys As String) As String
        Dim lstItems As New System.Collections.Generic.List(Of String)
        If Not String.IsNullOrEmpty(strKeys) Then
            For Each strKey As String In strKeys.Split(","c)
                strKey = strKey.Trim().Trim("'"c).Trim()
                If strKey.Length > 0 Then
                    lstItems.Add("'" & strKey.Replace("'", "''") & "'")
                End If
            Next
        End If
        If lstItems.Count = 0 Then
            Return "''"
        End If
        Return String.Join(",", lstItems)
    End Function

    ''' <summary>
    ''' Clears m_bCheckLogin at PreInit, ahead of Load, which clears it again.
    ''' </summary>
    Private Sub MTObjectNewRec_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        m_bCheckLogin = False
    End Sub

End Class
