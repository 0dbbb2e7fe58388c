' Builds a plain-text booking message for one order bill out of database rows. GetOrderBill runs
' one join over the SvcOrder tables and passes the resulting Recordset to a chain of GetNN
' functions. Each GetNN function writes one numbered segment, such as 12, 20 or 41, and most of
' them run their own lookup query through G_objService.DBConnection. Segments are fields joined by
' ":" and closed by "'" and a line break, so FormatField, FormatShipper, FormatShipper1 and
' FormatShipper3 replace those two characters in data and cut values to fixed widths or
' 35-character pieces. For bills with WholePartType 1001 or 1, the body segments repeat once per
' house bill, and the NBOL variants read SvcHBill by house-bill ID.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports ADODB
Module modOBLSvc
    '功能描述：组合表单
    Function GetOrderBill(ByVal lID As Long, ByVal bShow10 As Boolean) As String
        Dim strQuery As String
        Dim rs As New Recordset

        ' The extra named columns let the segment builders read OrderBillID, Package and the
        ' EDIDRCode alias by those exact names from this row of many joined tables.
        strQuery = "Select *,SvcOrderQuantity.CargoNameC As EDIDRCode,SvcOrderBill.OrderBillID,SvcOrderQuantity.package"
        strQuery = strQuery & " from SvcOrderBill,SvcOrderCargoName,SvcOrderShipper,SvcOrderQuantity,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort,SvcOrderDanger"
        ' These are inner joins. A bill that lacks any of its linked cargo-name, shipper, danger,
        ' quantity, voyage, customer or port rows gives no row here, and the function then returns
        ' empty.
        strQuery = strQuery & " Where SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
        strQuery = strQuery & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
        strQuery = strQuery & " And SvcOrderBill.OrderDangerID=SvcOrderDanger.OrderDangerID"
        strQuery = strQuery & " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
        strQuery = strQuery & " And SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
        strQuery = strQuery & " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
        strQuery = strQuery & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
        strQuery = strQuery & " And (SvcOrderBill.OrderBillID=" & lID & ")"

        rs = G_objService.DBConnection.Execute(strQuery)

        With rs
            If Not .EOF Then
                ' The 00 header and the 10 vessel segment are added only when bShow10 is True.
                ' Otherwise the text starts at segment 12.
                If bShow10 = True Then
                    GetOrderBill = GetOrderBill & Get00NB(0, "IFTMBF", "BOOKING", rs)
                    GetOrderBill = GetOrderBill & Get10(rs)
                End If

                ' WholePartType 1001 or 1 selects the per-house-bill layout. Every other value,
                ' including Null-free zero, builds a single set of body segments from the master
                ' row.
                If (.Fields("WholePartType").Value = 1001 Or .Fields("WholePartType").Value = 1) Then
                    Dim ulngHBillID As Integer
                    Dim rsHBill As ADODB.Recordset
                    ' House bills are read in MBLCode order, so their segment blocks appear in
                    ' that order in the output.
                    rsHBill = G_objService.DBConnection.Execute("Select SvcHBill.* From SvcHBill where  SvcHBill.OrderBillID=" & lID & " Order By SvcHBill.MBLCode")
                    With rsHBill
                        Do While Not .EOF
                            ' The house-bill ID is the key each NBOL builder uses to run its own
                            ' SvcHBill query for this iteration.
                            ulngHBillID = G_objService.SB_MyVal(.Fields("HBillID").Value)
                            ' Get12, Get60 and Get71 receive only the master row, so their lines
                            ' are identical in every house-bill block. The segments from 14 to 47
                            ' change per house bill.
                            GetOrderBill = GetOrderBill & Get12(rs)
                            GetOrderBill = GetOrderBill & Get14NBOL(rs, ulngHBillID)
                            GetOrderBill = GetOrderBill & Get20NBOL(rs, ulngHBillID)
                            GetOrderBill = GetOrderBill & Get21NBOL(rs, ulngHBillID)
                            GetOrderBill = GetOrderBill & Get22NBOL(rs, ulngHBillID)
                            GetOrderBill = GetOrderBill & Get40NBOL(rs, ulngHBillID)
                            GetOrderBill = GetOrderBill & Get41NBOL(rs, ulngHBillID)
                            GetOrderBill = GetOrderBill & Get44NBOL(rs, ulngHBillID)
                            GetOrderBill = GetOrderBill & Get47NBOL(rs, ulngHBillID)
                            GetOrderBill = GetOrderBill & Get60(rs)
                            GetOrderBill = GetOrderBill & Get71(rs)
                            .MoveNext()
                        Loop
                        ' Only the house-bill Recordset is closed here. The master rs stays open
                        ' after the function returns.
                        .Close()
                    End With
                Else

                    ' This is the single-bill layout. Every segment comes from the master row or
                    ' from lookups keyed by its OrderBillID, in the same order as in the
                    ' house-bill loop.
                    GetOrderBill = GetOrderBill & Get12(rs)
                    GetOrderBill = GetOrderBill & Get14(rs)
                    GetOrderBill = GetOrderBill & Get20(rs)
                    GetOrderBill = GetOrderBill & Get21(rs)
                    GetOrderBill = GetOrderBill & Get22(rs)
                    GetOrderBill = GetOrderBill & Get40(rs)
                    GetOrderBill = GetOrderBill & Get41(rs)
                    GetOrderBill = GetOrderBill & Get44(rs)
                    GetOrderBill = GetOrderBill & Get47(rs)
                    GetOrderBill = GetOrderBill & Get60(rs)
                    GetOrderBill = GetOrderBill & Get71(rs)
                End If
            End If
        End With
    End Function

    '功能描述：格式化每个域
    Function FormatField(ByVal strValue As String, ByVal lMaxLen As Long) As String
        ' ":" separates elements and "'" ends a segment in this message format. Data colons become
        ' "?" and apostrophes become "~" so field text cannot split or end a segment.
        strValue = Replace(strValue, ":", "?")
        strValue = Replace(strValue, "'", "~")
        If strValue Is Nothing Then strValue = ""
        ' A length of zero or less skips the width handling and returns the escaped text
        ' unchanged. A positive length is passed to SB_GetStringFixLength together with False.
        If lMaxLen > 0 Then
            FormatField = G_objService.SB_GetStringFixLength(strValue, lMaxLen, False)
        Else
            FormatField = strValue
        End If
    End Function

    '功能描述：格式化每个域，加0
    Function FormatField1(ByVal strValue As String, ByVal lMaxLen As Long) As String
        Dim lLen1 As Long
        Dim i As Long

        strValue = Replace(strValue, ":", "?")
        strValue = Replace(strValue, "'", "~")
        If strValue Is Nothing Then strValue = ""
        If lMaxLen > 0 Then
            FormatField1 = G_objService.SB_GetStringFixLength(strValue, lMaxLen, False)
        Else
            FormatField1 = strValue
        End If

        ' When the text is already lMaxLen long or longer, lLen1 is zero or negative and the loop
        ' adds nothing.
        lLen1 = lMaxLen - Len(FormatField1)
        For i = 1 To lLen1
            FormatField1 = "0" & FormatField1
        Next
    End Function

    '功能描述：格式化每个域，后加空格
    Function FormatField2(ByVal strValue As String, ByVal lMaxLen As Long) As String
        Dim lLen1 As Long
        Dim i As Long

        strValue = Replace(strValue, ":", "?")
        strValue = Replace(strValue, "'", "~")
        If strValue Is Nothing Then strValue = ""
        If lMaxLen > 0 Then
            FormatField2 = G_objService.SB_GetStringFixLength(strValue, lMaxLen, False)
        Else
            FormatField2 = strValue
        End If

        lLen1 = lMaxLen - Len(FormatField2)
        For i = 1 To lLen1
            FormatField2 = FormatField2 & " "
        Next
    End Function

    '功能描述：格式化时间
    Function FormatDate(ByVal vValue As Object) As String
        Dim strDate As String
        strDate = G_objService.GetShowDate(vValue)
        If strDate <> "" Then strDate = Replace(strDate, "-", "")
        FormatDate = strDate
    End Function

    ''' <summary>
    ''' Formats a number with lPoint decimal places using the Format function. A count of 0 rounds
    ''' to a whole number, and counts of 1, 2 and 3 end in the fixed patterns set below, so 12.3456
    ''' with 3 gives "12.346".
    ''' </summary>
    Function FormatNum(ByVal dValue As Double, ByVal lPoint As Long) As String
        Dim strPoint As String
        Dim W1 As Long
        If lPoint = 0 Then
            strPoint = Format(dValue, "0")
        Else
            For W1 = 0 To lPoint
                strPoint = strPoint & "0"
            Next
            strPoint = Format(dValue, "0." & strPoint)
        End If

        If lPoint = 1 Then strPoint = Format(dValue, "0.0")
        If lPoint = 2 Then strPoint = Format(dValue, "0.00")
        If lPoint = 3 Then strPoint = Format(dValue, "0.000")
        FormatNum = strPoint
    End Function

    '功能描述：格式shipper每35个字符加一个行尾标志(input)
    Function FormatShipper(ByVal strHeader As String, ByVal strShipper As String, ByVal lUserLen As Long) As String
        Dim arrSpecLin(0 To 29) As String
        Dim arrShipper(0 To 29) As String
        Dim W1 As Long
        Dim strItem As String


        ' Escaping must happen before CRLF becomes ":". Otherwise a colon that is part of the data
        ' would be treated as a line break in the split below.
        strShipper = Replace(strShipper, ":", "?")
        strShipper = Replace(strShipper, "'", "~")
        strShipper = Replace(strShipper, vbCrLf, ":")
        ' Only the first 29 source lines are kept, in arrSpecLin slots 0 to 28. Any text after
        ' them is dropped.
        For W1 = 1 To G_objService.SB_SeperateGetCount(strShipper, ":")
            If W1 > 29 Then Exit For
            arrSpecLin(W1 - 1) = G_objService.SB_SeperateGetItem(strShipper, W1, ":")
        Next
        Dim lCount As Long
        Dim lLen As Integer
        Dim LI As Long
        Dim lItemCount As Long
        lItemCount = 0
        ' Empty lines are skipped and take no slot. A longer line is cut into Int(len/35)+1
        ' pieces, so an 80-character line gives pieces of 35, 35 and 10 characters. A line of
        ' exactly 70 characters adds an empty third piece, which holds a slot but is skipped when
        ' joining. At most 30 pieces are kept.
        For W1 = 0 To 29
            If lItemCount > 29 Then Exit For
            lLen = Len(arrSpecLin(W1))
            If lLen = 0 Then
            ElseIf lLen > 35 Then
                lCount = Int(Len(arrSpecLin(W1)) / 35) + 1
                For LI = 0 To lCount - 1
                    If lItemCount > 29 Then Exit For
                    arrShipper(lItemCount) = Mid(arrSpecLin(W1), LI * 35 + 1, 35)
                    lItemCount = lItemCount + 1
                Next
            Else
                arrShipper(lItemCount) = arrSpecLin(W1)
                lItemCount = lItemCount + 1
            End If
        Next

        lUserLen = 0
        strItem = strHeader
        ' Segments close on the slot index, not on the count of non-empty pieces. After slots 5,
        ' 11, 17 and so on, the current segment is ended and a new one starts with strHeader.
        For W1 = 0 To 29
            If arrShipper(W1) <> "" Then
                If (W1 + 1) Mod 6 = 0 Then
                    strItem = strItem & arrShipper(W1)
                    lUserLen = lUserLen + Len(arrShipper(W1)) + 2
                    FormatShipper = FormatShipper & strItem & "'" & vbCrLf
                    strItem = strHeader
                Else
                    strItem = strItem & arrShipper(W1) & ":"
                    lUserLen = lUserLen + Len(arrShipper(W1)) + 2
                End If
            End If
        Next
        ' The last, open segment loses its trailing ":" and is closed with "'". Unlike in the
        ' loop, no line break follows it.
        If strItem <> "" Then
            If Right(strItem, 1) = ":" Then
                FormatShipper = FormatShipper & Left(strItem, Len(strItem) - 1) & "'"
            Else
                FormatShipper = FormatShipper & strItem & "'"
            End If
        End If
    End Function

    '功能描述：格式shipper每35个字符加一个行尾标志(input)
    Function FormatShipper1(ByVal strHeader As String, ByVal strShipper As String, ByVal lUserLen As Long) As String
        Dim arrSpecLin(0 To 29) As String
        Dim arrShipper(0 To 29) As String
        Dim W1 As Long
        Dim strItem As String


        strShipper = Replace(strShipper, ":", "?")
        strShipper = Replace(strShipper, "'", "~")
        strShipper = Replace(strShipper, vbCrLf, ":")
        For W1 = 1 To G_objService.SB_SeperateGetCount(strShipper, ":")
            If W1 > 29 Then Exit For
            arrSpecLin(W1 - 1) = G_objService.SB_SeperateGetItem(strShipper, W1, ":")
        Next
        Dim lCount As Long
        Dim lLen As Integer
        Dim LI As Long
        Dim lItemCount As Long
        lItemCount = 0
        For W1 = 0 To 29
            If lItemCount > 29 Then Exit For
            lLen = Len(arrSpecLin(W1))
            If lLen = 0 Then
            ElseIf lLen > 35 Then
                lCount = Int(Len(arrSpecLin(W1)) / 35) + 1
                For LI = 0 To lCount - 1
                    If lItemCount > 29 Then Exit For
                    arrShipper(lItemCount) = Mid(arrSpecLin(W1), LI * 35 + 1, 35)
                    lItemCount = lItemCount + 1
                Next
            Else
                arrShipper(lItemCount) = arrSpecLin(W1)
                lItemCount = lItemCount + 1
            End If
        Next

        lUserLen = 0
        strItem = strHeader
        For W1 = 0 To 29
            If arrShipper(W1) <> "" Then
                If (W1 + 1) Mod 4 = 0 Then
                    strItem = strItem & arrShipper(W1)
                    lUserLen = lUserLen + Len(arrShipper(W1)) + 2
                    ' A segment whose text ends in "?", which is an escaped colon, gets a ":"
                    ' appended after it before it is closed.
                    If Right(strItem, 1) = "?" Then strItem = strItem & ":"

                    ' A single trailing space is cut so the segment does not end with a space
                    ' before its "'". The length check keeps the item from being emptied.
                    If Right(strItem, 1) = " " And Len(strItem) >= 2 Then strItem = Left(strItem, Len(strItem) - 1)
                    FormatShipper1 = FormatShipper1 & strItem & "'" & vbCrLf
                    strItem = strHeader
                Else
                    strItem = strItem & arrShipper(W1) & ":"
                    lUserLen = lUserLen + Len(arrShipper(W1)) + 2
                End If
            End If
        Next
        If strItem <> "" Then
            If Right(strItem, Len(strHeader)) = strHeader Then FormatShipper1 = FormatShipper1 & Left(strItem, Len(strItem) - Len(strHeader))
        End If
        If strItem <> "" And strItem <> strHeader Then
            If Right(strItem, 1) = ":" Then
                FormatShipper1 = FormatShipper1 & Left(strItem, Len(strItem) - 1)
            Else
                FormatShipper1 = FormatShipper1 & strItem
            End If
        End If
        If strItem <> "" Then
            If Right(FormatShipper1, Len(strHeader)) = strHeader Then FormatShipper1 = FormatShipper1 & Left(strItem, Len(strItem) - Len(strHeader))
        End If
        ' The result ends with no line break and no "'". After exactly four pieces, "20::A:B:C:D'"
        ' plus CRLF is cut back to "20::A:B:C:D".
        If Right(FormatShipper1, 2) = vbCrLf Then FormatShipper1 = Left(FormatShipper1, Len(FormatShipper1) - 2)
        If FormatShipper1 <> "" Then
            If Right(FormatShipper1, 1) = "'" Then FormatShipper1 = Left(FormatShipper1, Len(FormatShipper1) - 1)
        End If

    End Function

    ''' <summary>
    ''' Normalizes whitespace, splits the text at line breaks into at most 29 items without any
    ''' 35-character cut, and groups four items per output line. Items are separated by three spaces
    ''' in the result. Colons and apostrophes are not escaped here.
    ''' </summary>
    Function FormatShipper4(ByVal strHeader As String, ByVal strShipper As String, ByVal lUserLen As Long) As String
        Dim arrSpecLin(0 To 29) As String
        Dim arrShipper(0 To 29) As String
        Dim W1 As Long
        Dim strItem As String
        strShipper = Replace(strShipper, Chr(9), Chr(32))
        strShipper = Replace(strShipper, ChrW(12288), Chr(32))
        ' Each pass turns every pair of spaces into one, roughly halving any run, so a run of 5
        ' spaces becomes 3, then 2, then 1. The twelve passes reduce runs of up to 4096 spaces to
        ' a single space.
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        ' The longest break runs are replaced first, so two, three or four line breaks in a row
        ' become one "@@" marker and produce no empty item. Five in a row leave one extra marker,
        ' which gives an empty item that is skipped.
        strShipper = Replace(strShipper, vbCrLf + vbCrLf + vbCrLf + vbCrLf, "@@")
        strShipper = Replace(strShipper, vbCrLf + vbCrLf + vbCrLf, "@@")
        strShipper = Replace(strShipper, vbCrLf + vbCrLf, "@@")
        strShipper = Replace(strShipper, vbCrLf, "@@")
        ' The @@ marker is the split point. Items beyond the 29th are dropped.
        For W1 = 1 To G_objService.SB_SeperateGetCount(strShipper, "@@")
            If W1 > 29 Then Exit For
            arrSpecLin(W1 - 1) = G_objService.SB_SeperateGetItem(strShipper, W1, "@@")
        Next
        Dim lCount As Long

        lCount = 0
        lUserLen = 0
        strItem = strHeader
        ' As in FormatShipper1, a line is closed on slot indexes 3, 7, 11 and so on. A closed line
        ' gets a trailing "@@" and a CRLF.
        For W1 = 0 To 29
            If arrSpecLin(W1) <> "" Then
                If (W1 + 1) Mod 4 = 0 Then
                    strItem = strItem & arrSpecLin(W1)
                    lUserLen = lUserLen + Len(arrSpecLin(W1)) + 2
                    If Right(strItem, 1) = "?" Then strItem = strItem & "@@"
                    FormatShipper4 = FormatShipper4 & strItem & "@@" & vbCrLf
                    strItem = strHeader
                Else
                    strItem = strItem & arrSpecLin(W1) & "@@"
                    lUserLen = lUserLen + Len(arrSpecLin(W1)) + 2
                End If
            End If
        Next
        If strItem <> "" Then
            If Right(strItem, Len(strHeader)) = strHeader Then FormatShipper4 = FormatShipper4 & Left(strItem, Len(strItem) - Len(strHeader))
        End If
        If strItem <> "" And strItem <> strHeader Then
            If Right(strItem, 2) = "@@" Then
                FormatShipper4 = FormatShipper4 & Left(strItem, Len(strItem) - 2)
            Else
                FormatShipper4 = FormatShipper4 & strItem
            End If
        End If
        If strItem <> "" Then
            If Right(FormatShipper4, Len(strHeader)) = strHeader Then FormatShipper4 = FormatShipper4 & Left(strItem, Len(strItem) - Len(strHeader))
        End If
        If Right(FormatShipper4, 2) = vbCrLf Then FormatShipper4 = Left(FormatShipper4, Len(FormatShipper4) - 2)
        If FormatShipper4 <> "" Then
            If Right(FormatShipper4, 1) = "'" Then FormatShipper4 = Left(FormatShipper4, Len(FormatShipper4) - 1)
        End If
        ' The markers become three spaces only after all trimming is done. For header "X" and
        ' items "a" and "b", the text "Xa@@b" becomes "Xa   b".
        FormatShipper4 = Replace(FormatShipper4, "@@", "   ")
    End Function

    ''' <summary>
    ''' Works like FormatShipper4, but first drops everything from the first blank line onward, so
    ''' only the opening block of the text is used.
    ''' </summary>
    Function FormatShipper6(ByVal strHeader As String, ByVal strShipper As String, ByVal lUserLen As Long) As String
        Dim arrSpecLin(0 To 29) As String
        Dim arrShipper(0 To 29) As String
        Dim W1 As Long
        Dim strItem As String
        Dim strString As Integer
        ' InStr returns the 1-based position of the first CRLF CRLF, and subtracting 1 gives the
        ' count of characters before it. For "AB" followed by a blank line, 2 characters are kept.
        ' If the text starts with a blank line (count 0) or has none (count -1), it is kept whole.
        strString = InStr(strShipper, vbCrLf & vbCrLf) - 1
        If strString > 0 Then strShipper = Left(strShipper, strString)
        strShipper = Replace(strShipper, Chr(9), Chr(32))
        strShipper = Replace(strShipper, ChrW(12288), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, Chr(32) & Chr(32), Chr(32))
        strShipper = Replace(strShipper, vbCrLf + vbCrLf + vbCrLf + vbCrLf, "@@")
        strShipper = Replace(strShipper, vbCrLf + vbCrLf + vbCrLf, "@@")
        strShipper = Replace(strShipper, vbCrLf + vbCrLf, "@@")
        strShipper = Replace(strShipper, vbCrLf, "@@")
        For W1 = 1 To G_objService.SB_SeperateGetCount(strShipper, "@@")
            If W1 > 29 Then Exit For
            arrSpecLin(W1 - 1) = G_objService.SB_SeperateGetItem(strShipper, W1, "@@")
        Next
        Dim lCount As Long

        lCount = 0
        lUserLen = 0
        strItem = strHeader
        For W1 = 0 To 29
            If arrSpecLin(W1) <> "" Then
                If (W1 + 1) Mod 4 = 0 Then
                    strItem = strItem & arrSpecLin(W1)
                    lUserLen = lUserLen + Len(arrSpecLin(W1)) + 2
                    If Right(strItem, 1) = "?" Then strItem = strItem & "@@"
                    FormatShipper6 = FormatShipper6 & strItem & "@@" & vbCrLf
                    strItem = strHeader
                Else
                    strItem = strItem & arrSpecLin(W1) & "@@"
                    lUserLen = lUserLen + Len(arrSpecLin(W1)) + 2
                End If
            End If
        Next
        If strItem <> "" Then
            If Right(strItem, Len(strHeader)) = strHeader Then FormatShipper6 = FormatShipper6 & Left(strItem, Len(strItem) - Len(strHeader))
        End If
        If strItem <> "" And strItem <> strHeader Then
            If Right(strItem, 2) = "@@" Then
                FormatShipper6 = FormatShipper6 & Left(strItem, Len(strItem) - 2)
            Else
                FormatShipper6 = FormatShipper6 & strItem
            End If
        End If
        If strItem <> "" Then
            If Right(FormatShipper6, Len(strHeader)) = strHeader Then FormatShipper6 = FormatShipper6 & Left(strItem, Len(strItem) - Len(strHeader))
        End If
        If Right(FormatShipper6, 2) = vbCrLf Then FormatShipper6 = Left(FormatShipper6, Len(FormatShipper6) - 2)
        If FormatShipper6 <> "" Then
            If Right(FormatShipper6, 1) = "'" Then FormatShipper6 = Left(FormatShipper6, Len(FormatShipper6) - 1)
        End If
        FormatShipper6 = Replace(FormatShipper6, "@@", "   ")
    End Function

    ''' <summary>
    ''' Puts every non-empty line of the text on its own output line. The header of each following
    ''' line carries a running number, and "@@" markers finally become three spaces. This variant
    ''' neither collapses spaces nor escapes ":" and "'".
    ''' </summary>
    Function FormatShipper5(ByVal strHeader As String, ByVal strShipper As String, ByVal lUserLen As Long) As String
        Dim arrSpecLin(0 To 29) As String
        Dim arrShipper(0 To 29) As String
        Dim W1 As Long
        Dim strItem As String

        strShipper = Replace(strShipper, vbCrLf + vbCrLf + vbCrLf + vbCrLf, "@@")
        strShipper = Replace(strShipper, vbCrLf + vbCrLf + vbCrLf, "@@")
        strShipper = Replace(strShipper, vbCrLf + vbCrLf, "@@")
        strShipper = Replace(strShipper, vbCrLf, "@@")
        For W1 = 1 To G_objService.SB_SeperateGetCount(strShipper, "@@")
            If W1 > 29 Then Exit For
            arrSpecLin(W1 - 1) = G_objService.SB_SeperateGetItem(strShipper, W1, "@@")
        Next
        Dim lCount As Long
        Dim lItemCount As Long

        lCount = 0
        lItemCount = 0
        lUserLen = 0
        strItem = strHeader
        For W1 = 0 To 29
            If arrSpecLin(W1) <> "" Then
                ' Any whole number Mod 1 is 0, so every non-empty item closes its own line and the
                ' Else branch is never taken.
                If (W1 + 1) Mod 1 = 0 Then
                    lItemCount = lItemCount + 1
                    strItem = strItem & arrSpecLin(W1)
                    lUserLen = lUserLen + Len(arrSpecLin(W1)) + 2
                    If Right(strItem, 1) = "?" Then strItem = strItem & "@@"
                    FormatShipper5 = FormatShipper5 & strItem & "@@" & vbCrLf
                    ' The next line's header is strHeader followed by the count of lines written
                    ' so far. With header "H" and items "a", "b" and "c", the lines start "Ha",
                    ' "H1b" and "H2c".
                    strItem = strHeader & lItemCount
                Else
                    strItem = strItem & arrSpecLin(W1) & "@@"
                    lUserLen = lUserLen + Len(arrSpecLin(W1)) + 2
                End If
            End If
        Next
        If strItem <> "" Then
            If Right(strItem, Len(strHeader) + 1) = strHeader & lItemCount Then FormatShipper5 = FormatShipper5 & Left(strItem, Len(strItem) - Len(strHeader) - 1)
        End If
        If strItem <> "" And strItem <> strHeader & lItemCount Then
            If Right(strItem, 2) = "@@" Then
                FormatShipper5 = FormatShipper5 & Left(strItem, Len(strItem) - 2)
            Else
                FormatShipper5 = FormatShipper5 & strItem
            End If
        End If
        If strItem <> "" Then
            If Right(FormatShipper5, Len(strHeader)) = strHeader Then FormatShipper5 = FormatShipper5 & Left(strItem, Len(strItem) - Len(strHeader))
        End If
        If Right(FormatShipper5, 2) = vbCrLf Then FormatShipper5 = Left(FormatShipper5, Len(FormatShipper5) - 2)
        If FormatShipper5 <> "" Then
            If Right(FormatShipper5, 1) = "'" Then FormatShipper5 = Left(FormatShipper5, Len(FormatShipper5) - 1)
        End If
        FormatShipper5 = Replace(FormatShipper5, "@@", "   ")
    End Function

    ''' <summary>
    ''' Works like FormatShipper1 but first cuts the text at its first blank line. It does not trim
    ''' a trailing space. Get47 uses it to format cargo names into segments of four 35-character
    ''' pieces.
    ''' </summary>
    Function FormatShipper3(ByVal strHeader As String, ByVal strShipper As String, ByVal lUserLen As Long) As String
        Dim arrSpecLin(0 To 29) As String
        Dim arrShipper(0 To 29) As String
        Dim W1 As Long
        Dim strItem As String
        Dim strString As Integer
        ' Same cut rule as in FormatShipper6: characters before the first CRLF CRLF are kept, and
        ' a text starting with a blank line or without one is used whole.
        strString = InStr(strShipper, vbCrLf & vbCrLf) - 1
        If strString > 0 Then strShipper = Left(strShipper, strString)
        strShipper = Replace(strShipper, ":", "?")
        strShipper = Replace(strShipper, "'", "~")
        strShipper = Replace(strShipper, vbCrLf, ":")
        For W1 = 1 To G_objService.SB_SeperateGetCount(strShipper, ":")
            If W1 > 29 Then Exit For
            arrSpecLin(W1 - 1) = G_objService.SB_SeperateGetItem(strShipper, W1, ":")
        Next
        Dim lCount As Long
        Dim lLen As Integer
        Dim LI As Long
        Dim lItemCount As Long
        lItemCount = 0
        For W1 = 0 To 29
            If lItemCount > 29 Then Exit For
            lLen = Len(arrSpecLin(W1))
            If lLen = 0 Then
            ElseIf lLen > 35 Then
                lCount = Int(Len(arrSpecLin(W1)) / 35) + 1
                For LI = 0 To lCount - 1
                    If lItemCount > 29 Then Exit For
                    arrShipper(lItemCount) = Mid(arrSpecLin(W1), LI * 35 + 1, 35)
                    lItemCount = lItemCount + 1
                Next
            Else
                arrShipper(lItemCount) = arrSpecLin(W1)
                lItemCount = lItemCount + 1
            End If
        Next

        lUserLen = 0
        strItem = strHeader
        For W1 = 0 To 29
            If arrShipper(W1) <> "" Then
                If (W1 + 1) Mod 4 = 0 Then
                    strItem = strItem & arrShipper(W1)
                    lUserLen = lUserLen + Len(arrShipper(W1)) + 2
                    If Right(strItem, 1) = "?" Then strItem = strItem & ":"
                    FormatShipper3 = FormatShipper3 & strItem & "'" & vbCrLf
                    strItem = strHeader
                Else
                    strItem = strItem & arrShipper(W1) & ":"
                    lUserLen = lUserLen + Len(arrShipper(W1)) + 2
                End If
            End If
        Next
        If strItem <> "" Then
            If Right(strItem, Len(strHeader)) = strHeader Then FormatShipper3 = FormatShipper3 & Left(strItem, Len(strItem) - Len(strHeader))
        End If
        If strItem <> "" And strItem <> strHeader Then
            If Right(strItem, 1) = ":" Then
                FormatShipper3 = FormatShipper3 & Left(strItem, Len(strItem) - 1)
            Else
                FormatShipper3 = FormatShipper3 & strItem
            End If
        End If
        If strItem <> "" Then
            If Right(FormatShipper3, Len(strHeader)) = strHeader Then FormatShipper3 = FormatShipper3 & Left(strItem, Len(strItem) - Len(strHeader))
        End If
        If Right(FormatShipper3, 2) = vbCrLf Then FormatShipper3 = Left(FormatShipper3, Len(FormatShipper3) - 2)
        If FormatShipper3 <> "" Then
            If Right(FormatShipper3, 1) = "'" Then FormatShipper3 = Left(FormatShipper3, Len(FormatShipper3) - 1)
        End If
    End Function

    ''' <summary>
    ''' Builds the 00 header segment "00:IFTMBF:BOOKING:9:SHTDNB:", followed by the agent's org
    ''' code. The shared rs supplies only the OrderBillID used to find that agent.
    ''' </summary>
    Function Get00NB(ByVal lType As Integer, ByVal strType As String, ByVal strTypeDes As String, ByVal rs As Recordset) As String
        Dim rsTMP As Recordset

        Get00NB = "00:" & strType & ":" & strTypeDes
        Get00NB = Get00NB & ":" & "9"
        Get00NB = Get00NB & ":" & "SHTDNB"
        Get00NB = Get00NB & ":"

        ' The *= operator is the old-style left outer join, so the bill row comes back even when
        ' no MTObject matches OrderAgentNo. The org code is then empty and the fallback below is
        ' used.
        rsTMP = G_objService.DBConnection.Execute("Select MTObject.orgcode From MTObject,SvcOrderBill Where SvcOrderBill.OrderAgentNo*=MTObject.ObjectNo  And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")

        ' If the lookup returns no row at all, no code and no extra ":" are written, and the
        ' segment ends "SHTDNB:'".
        If Not rsTMP.EOF Then
            If G_objService.SB_MyTrim(rsTMP.Fields("orgcode").Value) <> "" Then
                Get00NB = Get00NB & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("orgcode").Value), 35) & ":"
            Else
                ' PENNBO is written when the agent has no org code.
                Get00NB = Get00NB & "PENNBO" & ":"
            End If

        End If

        Get00NB = Get00NB & "'"
        Get00NB = Get00NB & vbCrLf
    End Function

    ''' <summary>
    ''' Builds the 10 vessel segment from the vessel's FatherNo and Chinese name, the voyage and the
    ''' carrier's org code, with STD written when the carrier has no code.
    ''' </summary>
    Function Get10(ByVal rs As Recordset) As String
        Dim rsTMP As Recordset

        Get10 = "10:"

        rsTMP = G_objService.DBConnection.Execute("Select MTVessle.FatherNo,MTVessle.VessleNameC From MTVessle,SvcOrderBill Where  SvcOrderBill.VessleNo *= MTVessle.VessleNo And (OrderBillID=" & rs.Fields("OrderBillID").Value & ")")

        If Not rsTMP.EOF Then
            Get10 = Get10 & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("FatherNo").Value), 35) & ":"
            Get10 = Get10 & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("VessleNameC").Value), 35) & ":"

        End If
        ' Spaces are removed only from the text built so far, the vessel code and name. The voyage
        ' appended next keeps any spaces it has.
        Get10 = Replace(Get10, " ", "")
        Get10 = Get10 & "V." & FormatField(G_objService.SB_MyTrim(rs.Fields("VOYAGE").Value), 10)
        ' A voyage that already starts with "V." would come out as "V.V."; this collapses it, so
        ' "V.123E" stays "V.123E". Every "WW" anywhere in the segment becomes "W".
        Get10 = Replace(Get10, "V.V.", "V.")
        Get10 = Replace(Get10, "WW", "W")
        ' The carrier lookup uses the same outer-join pattern as the agent lookup, keyed by
        ' CarrierNo.
        rsTMP = G_objService.DBConnection.Execute("Select MTObject.orgcode From MTObject,SvcOrderBill Where SvcOrderBill.CarrierNo*=MTObject.ObjectNo  And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")

        If Not rsTMP.EOF Then
            If G_objService.SB_MyTrim(rsTMP.Fields("orgcode").Value) <> "" Then
                Get10 = Get10 & ":" & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("orgcode").Value), 35) & "'"
            Else
                Get10 = Get10 & ":STD'"
            End If

        End If

        Get10 = Get10 & vbCrLf
    End Function

    ''' <summary>
    ''' A variant of Get10 that leaves the first element empty ("10::") and changes the tail
    ''' depending on lType1. Value 200 gives an import/export flag and fallback code IRS, value 100
    ''' gives an extra ":" and fallback STD.
    ''' </summary>
    Function Get10NBCL(ByVal rs As Recordset, ByVal lType1 As Integer) As String
        Dim rsTMP As Recordset

        Get10NBCL = "10::"
        rsTMP = G_objService.DBConnection.Execute("Select MTVessle.VessleNameC From MTVessle,SvcOrderBill Where  SvcOrderBill.VessleNo *= MTVessle.VessleNo And (OrderBillID=" & rs.Fields("OrderBillID").Value & ")")

        If Not rsTMP.EOF Then
            Get10NBCL = Get10NBCL & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("VessleNameC").Value), 35) & ":"

        End If


        Get10NBCL = Replace(Get10NBCL, " ", "")
        Get10NBCL = Get10NBCL & "V." & FormatField(G_objService.SB_MyTrim(rs.Fields("VOYAGE").Value), 10)
        Get10NBCL = Replace(Get10NBCL, "V.V.", "V.")
        Get10NBCL = Replace(Get10NBCL, "WW", "W")

        ' For 200, an ImExType of 0 writes "E:" and any other value writes "I:". Every "V." is
        ' then removed from the segment so far, including the voyage prefix.
        If lType1 = 200 Then
            If rs.Fields("ImExType").Value = 0 Then
                Get10NBCL = Get10NBCL & "E:"
            Else
                Get10NBCL = Get10NBCL & "I:"
            End If
            Get10NBCL = Replace(Get10NBCL, "V.", "")
        ElseIf lType1 = 100 Then
            Get10NBCL = Get10NBCL + ":"
        End If



        rsTMP = G_objService.DBConnection.Execute("Select MTObject.orgcode From MTObject,SvcOrderBill Where SvcOrderBill.CarrierNo*=MTObject.ObjectNo  And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")

        If Not rsTMP.EOF Then
            If G_objService.SB_MyTrim(rsTMP.Fields("orgcode").Value) <> "" Then
                Get10NBCL = Get10NBCL & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("orgcode").Value), 35) & "'"
            Else
                ' With an empty carrier code and an lType1 other than 100 or 200, no fallback code
                ' and no "'" are written.
                If lType1 = 200 Then
                    Get10NBCL = Get10NBCL & "IRS" & "'"
                ElseIf lType1 = 100 Then
                    Get10NBCL = Get10NBCL & "STD" & "'"
                End If

            End If

        End If


        Get10NBCL = Get10NBCL & vbCrLf
    End Function

    ''' <summary>
    ''' Builds the 12 port segment. The loading port is the fixed pair CNNGB and NINGBO, followed by
    ''' the discharge port code and name, then the delivery port name.
    ''' </summary>
    Private Function Get12(ByVal rs As Recordset) As String
        Dim rsTMP As Recordset

        Get12 = "12:CNNGB:NINGBO:"
        ' The discharge port comes from the order's discharge-voyage row. The outer join keeps the
        ' bill row even without a matching MTPort.
        rsTMP = G_objService.DBConnection.Execute("Select MTPort.PortNo,MTPort.PortNameC From MTPort,SvcOrderDisVslvoyage,SvcOrderBill Where SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID and SvcOrderDisVslvoyage.DischargePortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        If Not rsTMP.EOF Then
            Get12 = Get12 & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("PortNo").Value), 35) & ":"
            Get12 = Get12 & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("PortNameC").Value), 35) & "::"
        End If

        ' The delivery port name is written twice, each copy cut to 70 characters and separated by
        ' an empty element ("::").
        rsTMP = G_objService.DBConnection.Execute("Select MTPort.PortNameC From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.DeliveryPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        If Not rsTMP.EOF Then
            Get12 = Get12 & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("PortNameC").Value), 70) & "::"
            Get12 = Get12 & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("PortNameC").Value), 70)
        End If

        Get12 = Get12 & "'"
        Get12 = Get12 & vbCrLf
    End Function


    ''' <summary>
    ''' Builds the 14 segment from the quantity row linked through OrderSubQtyID, which is a
    ''' different link from the OrderQuantityID used by the main query, plus the transport mode.
    ''' </summary>
    Private Function Get14(ByVal rs As Recordset) As String
        Dim rsTMP As Recordset

        rsTMP = G_objService.DBConnection.Execute("Select SvcOrderQuantity.CargoNameC As EDIDRCode From SvcOrderQuantity,SvcOrderBill Where SvcOrderBill.OrderSubQtyID=SvcOrderQuantity.OrderQuantityID And SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value)
        ' Without that sub-quantity row, the function returns only a line break, which leaves an
        ' empty line in the message.
        If Not rsTMP.EOF Then
            Get14 = "14::::"
            Get14 = Get14 & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("EDIDRCode").Value), 20) & ":"
            Get14 = Get14 & ":::"
            ' CO_ConvertToString turns the TransModeType value into its text from the
            ' AREG_IMPORTIXPORT constant group. FormatField then cuts it to 9 characters.
            Get14 = Get14 & FormatField(G_objService.CO_ConvertToString(SysConst.AllConstants.AREG_IMPORTIXPORT, rs.Fields("TransModeType").Value), 9) & "'"
        End If
        Get14 = Get14 & vbCrLf
    End Function

    ''' <summary>
    ''' The house-bill version of segment 14: it writes the house bill's MBLCode where Get14 writes
    ''' the cargo code. If the house bill has no cargo-name or shipper row, the result is empty and
    ''' no line break is added.
    ''' </summary>
    Private Function Get14NBOL(ByVal rs As Recordset, ByVal lHBillID As Integer) As String
        Dim rsTMP As Recordset
        Dim strLine As String
        rsTMP = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not rsTMP.EOF Then
            strLine = "14::::"
            strLine = strLine & FormatField(G_objService.SB_MyTrim(rsTMP.Fields("MBLCode").Value), 20) & ":"
            strLine = strLine & ":::"
            strLine = strLine & FormatField(G_objService.CO_ConvertToString(SysConst.AllConstants.AREG_IMPORTIXPORT, rs.Fields("TransModeType").Value), 9) & "'"
            Get14NBOL = strLine & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' Builds the 20 shipper segment from the master row's SHIPPER text. The same clean, cut and
    ''' split steps are used for consignee (21), notify party (22) and marks (44).
    ''' </summary>
    Private Function Get20(ByVal rs As Recordset) As String
        Dim strShipper As String

        strShipper = G_objService.SB_MyTrim(rs.Fields("SHIPPER").Value)
        ' Commas and periods become spaces before SanitizeText runs. SanitizeText also collapses
        ' the runs of spaces this can create.
        strShipper = Replace(strShipper, ",", " ")
        strShipper = Replace(strShipper, ".", " ")
        If strShipper <> "" Then
            strShipper = SanitizeText(strShipper)
            ' The 60-character cap limits the text to two 35-character pieces in FormatShipper1.
            ' For example, 60 characters become "20::" plus 35 characters, ":", and the remaining
            ' 25 characters.
            strShipper = Left(strShipper, 60)
        End If

        ' FormatShipper1 leaves the segment unterminated, so the "'" and the line break are added
        ' here. An empty shipper still gives a "20::'" line.
        Get20 = Get20 & G_objService.SB_MyTrim(FormatShipper1("20::", strShipper, 200)) & "'"

        Get20 = Get20 & vbCrLf
    End Function

    ''' <summary>
    ''' Shipper segment for one house bill, read from the SvcHBill row joined to its cargo-name and
    ''' shipper rows. If that join finds no row, nothing is returned.
    ''' </summary>
    Private Function Get20NBOL(ByVal rs As Recordset, ByVal lHBillID As Integer) As String
        Dim strShipper As String
        Dim rsTMP As Recordset

        rsTMP = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not rsTMP.EOF Then
            strShipper = G_objService.SB_MyTrim(rsTMP.Fields("SHIPPER").Value)
            strShipper = Replace(strShipper, ",", " ")
            strShipper = Replace(strShipper, ".", " ")
            If strShipper <> "" Then
                strShipper = SanitizeText(strShipper)
                strShipper = Left(strShipper, 60)
            End If

            Get20NBOL = Get20NBOL & G_objService.SB_MyTrim(FormatShipper1("20::", strShipper, 200)) & "'"
            Get20NBOL = Get20NBOL & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' Consignee segment 21 from the master row, built with the same steps as Get20.
    ''' </summary>
    Private Function Get21(ByVal rs As Recordset) As String
        Dim strShipper As String

        strShipper = G_objService.SB_MyTrim(rs.Fields("Consignee").Value)
        strShipper = Replace(strShipper, ",", " ")
        strShipper = Replace(strShipper, ".", " ")
        If strShipper <> "" Then
            strShipper = SanitizeText(strShipper)
            strShipper = Left(strShipper, 60)
        End If

        Get21 = Get21 & G_objService.SB_MyTrim(FormatShipper1("21::", strShipper, 200)) & "'"

        Get21 = Get21 & vbCrLf
    End Function

    ''' <summary>
    ''' Consignee segment 21 for one house bill. It is empty when the house bill's join finds no
    ''' row.
    ''' </summary>
    Private Function Get21NBOL(ByVal rs As Recordset, ByVal lHBillID As Integer) As String
        Dim strShipper As String
        Dim rsTMP As Recordset

        rsTMP = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not rsTMP.EOF Then
            strShipper = G_objService.SB_MyTrim(rsTMP.Fields("Consignee").Value)
            strShipper = Replace(strShipper, ",", " ")
            strShipper = Replace(strShipper, ".", " ")
            If strShipper <> "" Then
                strShipper = SanitizeText(strShipper)
                strShipper = Left(strShipper, 60)
            End If

            Get21NBOL = Get21NBOL & G_objService.SB_MyTrim(FormatShipper1("21::", strShipper, 200)) & "'"
            Get21NBOL = Get21NBOL & vbCrLf
        End If
    End Function


    ''' <summary>
    ''' Notify-party segment 22 from the master row's Notifier text, built with the same steps as
    ''' Get20.
    ''' </summary>
    Private Function Get22(ByVal rs As Recordset) As String
        Dim strShipper As String

        strShipper = G_objService.SB_MyTrim(rs.Fields("Notifier").Value)
        strShipper = Replace(strShipper, ",", " ")
        strShipper = Replace(strShipper, ".", " ")
        If strShipper <> "" Then
            strShipper = SanitizeText(strShipper)
            strShipper = Left(strShipper, 60)
        End If
        Get22 = Get22 & G_objService.SB_MyTrim(FormatShipper1("22::", strShipper, 200)) & "'"

        Get22 = Get22 & vbCrLf
    End Function

    ''' <summary>
    ''' Notify-party segment 22 for one house bill. It is empty when the house bill's join finds no
    ''' row.
    ''' </summary>
    Private Function Get22NBOL(ByVal rs As Recordset, ByVal lHBillID As Integer) As String
        Dim strShipper As String
        Dim rsTMP As Recordset

        rsTMP = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not rsTMP.EOF Then
            strShipper = G_objService.SB_MyTrim(rsTMP.Fields("Notifier").Value)
            strShipper = Replace(strShipper, ",", " ")
            strShipper = Replace(strShipper, ".", " ")
            If strShipper <> "" Then
                strShipper = SanitizeText(strShipper)
                strShipper = Left(strShipper, 60)
            End If
            Get22NBOL = Get22NBOL & G_objService.SB_MyTrim(FormatShipper1("22::", strShipper, 200)) & "'"
            Get22NBOL = Get22NBOL & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' Writes one 40 line per container type on the order. Each line holds the type's StandarCode,
    ''' the total ContainerCount of its rows, and L for WholePartType 1001 or F otherwise. Rows with
    ''' codes A (2), A (1) and B (3) give "40:A:3:F'" then "40:B:3:F'".
    ''' </summary>
    Private Function Get40(ByVal rs As Recordset) As String
        Dim strGoogle As String
        Dim lCount As Integer
        Dim rsTMP As Recordset

        ' The text "google" marks that no row has been read yet. The first row replaces it with
        ' that row's code.
        strGoogle = "google"
        lCount = 0
        ' Sorting by StandarCode puts equal codes next to each other, so a group ends exactly when
        ' the code changes.
        rsTMP = G_objService.DBConnection.Execute("Select StandarCode,ContainerCount From SvcOrderContainer,MTContainerType Where  SvcOrderContainer.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (OrderBillID=" & rs.Fields("OrderBillID").Value & ") order by StandarCode")
        Do While Not rsTMP.EOF
            If strGoogle = "google" Then
                strGoogle = G_objService.SB_MyTrim(rsTMP.Fields("StandarCode").Value)
            End If

            If strGoogle <> G_objService.SB_MyTrim(rsTMP.Fields("StandarCode").Value) Then
                Get40 = Get40 & "40:"
                ' Replacing the count's whole text with strGoogle yields strGoogle itself, so this
                ' element holds the code of the group being closed.
                Get40 = Get40 & FormatField(lCount.ToString().Replace(lCount.ToString(), strGoogle), 35) & ":"
                Get40 = Get40 & FormatField(lCount, 6) & ":"
                If rs.Fields("WholePartType").Value = 1001 Then
                    Get40 = Get40 & "L'"
                Else
                    Get40 = Get40 & "F'"
                End If
                Get40 = Get40 & vbCrLf

                ' The row that changed the code starts the new group with its own ContainerCount.
                strGoogle = G_objService.SB_MyTrim(rsTMP.Fields("StandarCode").Value)
                lCount = G_objService.SB_MyVal(rsTMP.Fields("ContainerCount").Value)
            Else
                strGoogle = G_objService.SB_MyTrim(rsTMP.Fields("StandarCode").Value)
                lCount = lCount + G_objService.SB_MyVal(rsTMP.Fields("ContainerCount").Value)
            End If
            rsTMP.MoveNext()
        Loop

        ' The last group is written after the loop. With no container rows, no 40 line is
        ' written.
        If strGoogle <> "google" Then
            Get40 = Get40 & "40:"
            Get40 = Get40 & FormatField(strGoogle, 35) & ":"
            Get40 = Get40 & FormatField(lCount, 6) & ":"
            If rs.Fields("WholePartType").Value = 1001 Then
                Get40 = Get40 & "L'"
            Else
                Get40 = Get40 & "F'"
            End If
            Get40 = Get40 & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' House-bill version of Get40. It counts container-detail rows per StandarCode for this house
    ''' bill instead of summing a count column, so each row adds 1.
    ''' </summary>
    Private Function Get40NBOL(ByVal rs As Recordset, ByVal lhbillid As Integer) As String
        Dim strGoogle As String
        Dim lCount As Integer
        Dim rsTMP As Recordset

        strGoogle = "google"
        lCount = 0
        rsTMP = G_objService.DBConnection.Execute("Select StandarCode From SvcConBill,SvcConDetail,MTContainerType Where  SvcConBill.ConBillID=SvcConDetail.ConBillID and SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (SvcConDetail.HBillID=" & lhbillid & ") order by StandarCode")
        Do While Not rsTMP.EOF
            If strGoogle = "google" Then
                strGoogle = G_objService.SB_MyTrim(rsTMP.Fields("StandarCode").Value)
            End If

            If strGoogle <> G_objService.SB_MyTrim(rsTMP.Fields("StandarCode").Value) Then
                Get40NBOL = Get40NBOL & "40:"
                Get40NBOL = Get40NBOL & FormatField(strGoogle, 35) & ":"
                Get40NBOL = Get40NBOL & FormatField(lCount, 6) & ":"
                If rs.Fields("WholePartType").Value = 1001 Then
                    Get40NBOL = Get40NBOL & "L'"
                Else
                    Get40NBOL = Get40NBOL & "F'"
                End If
                Get40NBOL = Get40NBOL & vbCrLf
                strGoogle = G_objService.SB_MyTrim(rsTMP.Fields("StandarCode").Value)
                ' The row that starts a new group counts as 1.
                lCount = 1
            Else
                strGoogle = G_objService.SB_MyTrim(rsTMP.Fields("StandarCode").Value)
                lCount = lCount + 1
            End If
            rsTMP.MoveNext()
        Loop

        If strGoogle <> "google" Then
            Get40NBOL = Get40NBOL & "40:"
            Get40NBOL = Get40NBOL & FormatField(strGoogle, 35) & ":"
            Get40NBOL = Get40NBOL & FormatField(lCount, 6) & ":"
            If rs.Fields("WholePartType").Value = 1001 Then
                Get40NBOL = Get40NBOL & "L'"
            Else
                Get40NBOL = Get40NBOL & "F'"
            End If
            Get40NBOL = Get40NBOL & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' Builds the 41 quantity segment "41::::count::package:weight:volume'". It uses 0 decimals for
    ''' the count, 1 for the weight and 3 for the volume.
    ''' </summary>
    Private Function Get41(ByVal rs As Recordset) As String

        Get41 = "41::::"
        ' SB_MyTrim returns text. Under Option Strict Off it is converted to the Double that
        ' FormatNum expects.
        Get41 = Get41 & FormatNum(G_objService.SB_MyTrim(rs.Fields("QuantityCount").Value), 0) & ":"
        Get41 = Get41 & "" & ":"
        Get41 = Get41 & FormatField(G_objService.SB_MyTrim(rs.Fields("Package").Value), 35) & ":"
        Get41 = Get41 & FormatNum(G_objService.SB_MyTrim(rs.Fields("WeightCount").Value), 1) & ":"
        ' The range checks compare the two-decimal text as a number, but every branch writes the
        ' same three-decimal volume. For example, 12.3456 is written as "12.346".
        If FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) < 10 Then
            Get41 = Get41 & FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3) & "'"
        ElseIf FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) < 100 And FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) >= 10 Then
            Get41 = Get41 & FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3) & "'"
        ElseIf FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) < 1000 And FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) >= 100 Then
            Get41 = Get41 & FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3) & "'"
        ElseIf FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) >= 1000 Then
            Get41 = Get41 & FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3) & "'"
        End If

        Get41 = Get41 & vbCrLf
    End Function

    ''' <summary>
    ''' House-bill version of segment 41. Count, weight and volume come from the house bill's own
    ''' quantity row, while the package text still comes from the master row.
    ''' </summary>
    Private Function Get41NBOL(ByVal rs As Recordset, ByVal lHBillid As Integer) As String
        Dim rsTMP As Recordset

        rsTMP = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderQuantity.* From SvcHBill,SvcOrderQuantity Where  SvcHBill.OrderQuantityID= SvcOrderQuantity.OrderQuantityID And SvcHBill.HBillID=" & lHBillid)
        If Not rsTMP.EOF Then
            Get41NBOL = "41::::"
            Get41NBOL = Get41NBOL & FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("QuantityCount").Value), 0) & ":"
            Get41NBOL = Get41NBOL & ":"
            Get41NBOL = Get41NBOL & FormatField(G_objService.SB_MyTrim(rs.Fields("Package").Value), 35) & ":"
            Get41NBOL = Get41NBOL & FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("WeightCount").Value), 1) & ":"
            If FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("VolumnCount").Value), 2) < 10 Then
                Get41NBOL = Get41NBOL & FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("VolumnCount").Value), 3) & "'"
            ElseIf FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("VolumnCount").Value), 2) < 100 And FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("VolumnCount").Value), 2) >= 10 Then
                Get41NBOL = Get41NBOL & FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("VolumnCount").Value), 3) & "'"
            ElseIf FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("VolumnCount").Value), 2) < 1000 And FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("VolumnCount").Value), 2) >= 100 Then
                Get41NBOL = Get41NBOL & FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("VolumnCount").Value), 3) & "'"
            ElseIf FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("VolumnCount").Value), 2) >= 1000 Then
                Get41NBOL = Get41NBOL & FormatNum(G_objService.SB_MyTrim(rsTMP.Fields("VolumnCount").Value), 3) & "'"
            End If
            Get41NBOL = Get41NBOL & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' Builds the 44 marks segment. The 15-character cap keeps the marks within one 35-character
    ''' piece.
    ''' </summary>
    Private Function Get44(ByVal rs As Recordset) As String
        Dim strShipper As String

        strShipper = G_objService.SB_MyTrim(rs.Fields("Mark").Value)
        strShipper = Replace(strShipper, ",", " ")
        strShipper = Replace(strShipper, ".", " ")
        If strShipper <> "" Then
            strShipper = SanitizeText(strShipper)
            strShipper = Left(strShipper, 15)
        End If

        Get44 = Get44 & G_objService.SB_MyTrim(FormatShipper1("44:", strShipper, 200)) & "'"
        Get44 = Get44 & vbCrLf
    End Function

    ''' <summary>
    ''' Marks segment 44 for one house bill. It is empty when the house bill's join finds no row.
    ''' </summary>
    Private Function Get44NBOL(ByVal rs As Recordset, ByVal lHBillid As Integer) As String
        Dim strShipper As String
        Dim rsTMP As Recordset

        rsTMP = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillid)
        If Not rsTMP.EOF Then
            strShipper = G_objService.SB_MyTrim(rsTMP.Fields("Mark").Value)
            strShipper = Replace(strShipper, ",", " ")
            strShipper = Replace(strShipper, ".", " ")
            If strShipper <> "" Then
                strShipper = SanitizeText(strShipper)
                strShipper = Left(strShipper, 15)
            End If

            Get44NBOL = Get44NBOL & G_objService.SB_MyTrim(FormatShipper1("44:", strShipper, 200)) & "'"
            Get44NBOL = Get44NBOL & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' Builds the 47 cargo-name segment(s) with FormatShipper3. Only the text before the first
    ''' blank line is used, cut into 35-character pieces with four per segment. The final "'" is
    ''' added here.
    ''' </summary>
    Private Function Get47(ByVal rs As Recordset) As String

        Get47 = Get47 & FormatShipper3("47:", G_objService.SB_MyTrim(rs.Fields("CargoName").Value), 200) & "'"
        Get47 = Get47 & vbCrLf
    End Function

    ''' <summary>
    ''' Cargo-name segment 47 for one house bill. It is empty when the house bill's join finds no
    ''' row.
    ''' </summary>
    Private Function Get47NBOL(ByVal rs As Recordset, ByVal lHBillID As Integer) As String
        Dim rsTMP As Recordset
        rsTMP = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not rsTMP.EOF Then
            Get47NBOL = Get47NBOL & FormatShipper3("47:", G_objService.SB_MyTrim(rsTMP.Fields("CargoName").Value), 200) & "'"
            Get47NBOL = Get47NBOL & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' Writes one 48 line per container on the bill. Each line holds the container code, seal, type
    ''' code, L or F, quantity, package number and both weights. The values are trimmed but not run
    ''' through FormatField.
    ''' </summary>
    Private Function Get48(ByRef rs As Recordset) As String
        Dim rsCon As ADODB.Recordset
        Dim strCon As String

        rsCon = G_objService.DBConnection.Execute("Select MTContainerType.StandarCode,SvcConBill.ConWt,SvcConBill.TotalQty,SvcConBill.TotalWt,SvcConBill.TotalVol,SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill,MTContainerType Where SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo and (SvcConBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")

        Do While Not rsCon.EOF

            strCon = strCon & "48:"
            strCon = strCon & G_objService.SB_MyTrim(rsCon.Fields("ContainerCode").Value) & ":"
            strCon = strCon & G_objService.SB_MyTrim(rsCon.Fields("SealCode").Value) & ":"
            strCon = strCon & G_objService.SB_MyTrim(rsCon.Fields("StandarCode").Value) & ":"
            ' L or F is chosen by the same WholePartType 1001 test used in segment 40.
            If rs.Fields("WholePartType").Value = 1001 Then
                strCon = strCon & "L:"
            Else
                strCon = strCon & "F:"
            End If

            strCon = strCon & G_objService.SB_MyVal(rsCon.Fields("TotalQty").Value) & ":"
            strCon = strCon & G_objService.SB_MyTrim(rs.Fields("PackageNo").Value) & ":"
            strCon = strCon & G_objService.SB_MyTrim(rsCon.Fields("TotalWt").Value) & ":"
            strCon = strCon & G_objService.SB_MyTrim(rsCon.Fields("ConWt").Value) & "'"
            strCon = strCon & vbCrLf


            rsCon.MoveNext()
        Loop

        Get48 = strCon

    End Function

    ''' <summary>
    ''' Writes the 60 payment segment. An MstPayModeType of 1 gives "C:FREIGHT COLLECT", and any
    ''' other value, including one SB_MyVal reads as 0, gives "P:FREIGHT PREPAID".
    ''' </summary>
    Private Function Get60(ByVal rs As Recordset) As String

        Get60 = Get60 & "60"
        If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 1 Then
            Get60 = Get60 & ":" & "C" & ":" & "FREIGHT COLLECT'"
        Else
            Get60 = Get60 & ":" & "P" & ":" & "FREIGHT PREPAID'"
        End If

        Get60 = Get60 & vbCrLf
    End Function

    ''' <summary>
    ''' Writes the fixed 71 segment "71::::  THREE'". It reads nothing from rs.
    ''' </summary>
    Private Function Get71(ByVal rs As Recordset) As String

        Get71 = Get71 & "71::::  THREE'"

        Get71 = Get71 & vbCrLf
    End Function
    ''' <summary>
    ''' Turns ASCII punctuation and symbols, plus the same four gaps in the block just above
    ''' ChrW(65280), into spaces. Letters, digits, spaces, control characters and other characters
    ''' such as CJK text are kept. It then folds line breaks and tabs to spaces and collapses runs
    ''' of spaces. For example, "A&amp;B" becomes "A B".
    ''' </summary>
    Public Function SanitizeText(ByVal input As String) As String
        Dim inputArr() As Char = input.ToCharArray

        For i As Integer = 0 To inputArr.Length - 1
            ' Plain spaces are left as they are, which is why the punctuation test below starts
            ' strictly above " ".
            If inputArr(i) = " "c Then
            ElseIf inputArr(i) > " "c And inputArr(i) < "0"c Or inputArr(i) > "9"c And inputArr(i) < "A"c Or inputArr(i) > "Z"c And inputArr(i) < "a"c Or inputArr(i) > "z"c And inputArr(i) < ChrW(127) Then
                inputArr(i) = " "c
            ElseIf inputArr(i) > ChrW(65280) And inputArr(i) < ChrW(65296) Or inputArr(i) > ChrW(65305) And inputArr(i) < ChrW(65313) Or inputArr(i) > ChrW(65338) And inputArr(i) < ChrW(65345) Or inputArr(i) > ChrW(65370) And inputArr(i) < ChrW(65375) Then
                inputArr(i) = " "c
            End If
        Next
        Dim tempString As String
        tempString = G_objService.SB_MyTrim(inputArr)
        ' CR and LF are below " ", so the loop keeps them. Whole CRLF pairs are turned into spaces
        ' here instead.
        tempString = Replace(tempString, vbCrLf, " ")
        tempString = Replace(tempString, Chr(9), Chr(32))
        tempString = Replace(tempString, ChrW(12288), Chr(32))
        ' Repeated halving of double spaces, as in FormatShipper4, leaves one space in any run of
        ' up to 4096.
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        tempString = Replace(tempString, Chr(32) & Chr(32), Chr(32))
        SanitizeText = New String(tempString)
    End Function
End Module
