Module modSQL
    Public Function FC_FormatSQLString(strValue As String) As String
        ' *************************************************
        ' * 處理 SQL string 的User Define Function       *
        ' * 輸入參數： strValue (ByVal)                   *
        ' *             To Be Formatting 的 String       *
        ' * 傳出值：string                                *
        ' *         格式化過的字串                        *
        ' *************************************************
        ' * 程式說明：
        ' *
        ' * 把所有輸入字串中的單一個 ''' 變成 '''' 當 SQL string中有
        ' * 出現 '(單引號) 時, 或會導致SQL Server 認為 quotation mark 並不成對造成語法錯誤,
        ' * 故需要利用Function把 ' 轉成 ''
        ' ************************************************* 

        ' Model's Declaration
        Dim strTest As String
        ' Positions are held in a Short, so a quote past position 32767 raises an overflow.
        Dim iStartPos As Short

        ' 先把空白(white space)給拿掉
        strTest = Trim(strValue)

        ' 找第一個 '
        iStartPos = CType(InStr(strTest, "'"), Short)

        ' 如果有找到
        While iStartPos > 0
            ' 把字串用 '' 取代 ' (因為多加了一個 ' 所以字串會長一位)
            strTest = Left(strTest, iStartPos) + "'" + Right(strTest, Len(strTest) - iStartPos)
            ' 把 iStartPos 累加二以繞過剛剛加入的 ' (多加了一個 ')
            iStartPos = CType(InStr(iStartPos + 2, strTest, "'"), Short)
        End While

        FC_FormatSQLString = strTest
    End Function
    Public Function FC_AddSQLString(ByVal strUnformat As String, ByVal strAdd As String) As String
        ' *************************************************
        ' * 加入 where condition 到 SQL statement 的     *
        ' * User Define Function                          *
        ' * 輸入參數： strUnformat (ByVal)                *
        ' *             沒有加入 where condition 的       *
        ' *             SQL Statement                     *
        ' *         strAdd (ByVal)                        *
        ' *             欲加入的 where Condition 字串    *
        ' * 傳出值：String                                *
        ' *         已加入的 where Condition 字串         *
        ' *************************************************
        ' * 程式說明：
        ' *
        ' * 利用簡單的將字串的重組來加入 where condition 到 SQL 的
        ' * statement 中, 要加入 where condition 的狀況有以下幾種:
        ' * 1. 原 SQL statement 已有 where condition 的部分情況
        ' *     這時候 where condition 要使用 AND 來把新舊 condition
        ' *     接起來.
        ' * 2. 原 SQL statement 沒有 where condition.
        ' *     這時候需要自動加入 Where
        ' *     另外, 為了SQL Statement 的正確執行的關係有以下幾情況:
        ' *         2A. 原 SQL statement 有包括 Group By Order By
        ' *             在這狀況下, 要把 where condition 加入在
        ' *             Group By 與 Order By 之前.
        ' *         2B. 原 SQL statement 有包括 Order By 但沒有
        ' *             包括 Group By
        ' *             把 where condition 加入在 Order By 之前.
        ' *         2C. 原 SQL statement 有包括 Group By 但沒有
        ' *             包括 Order By
        ' *             把 where condition 加入在 Group By 之前.
        ' *         2D. 都沒有...
        ' *  *Note 此 function 不能處理 sub-query 時的 where condition,
        ' *     除非在傳入參數的指定下.
        ' * 
        ' ************************************************* 

        ' Model's Declaration

        Dim iKeywordStartPos As Integer
        Dim iWherePos As Integer
        Dim iGroupByPos As Integer
        Dim iOrderByPos As Integer
        Dim strGroupBy As String
        Dim strOrderBy As String


        strGroupBy = ""
        strOrderBy = ""

        strAdd = Trim(strAdd)

        '沒有加入 where condition
        If strAdd = "" Then
            ' An empty or blank condition returns the statement untouched, without trimming it.
            Return strUnformat
        End If

        '檢察原 SQL statement中有沒有包括 FROM
        iKeywordStartPos = InStr(1, strUnformat, "From", CompareMethod.Text)

        ' 如果沒有包括 FROM
        If iKeywordStartPos = 0 Then
            ' 只是把指定條件加入
            FC_AddSQLString = strUnformat & " " & Trim(strAdd)
        Else
            ' The From position is discarded. From here on this holds only the earliest Group By
            ' or Order By position.
            iKeywordStartPos = 0

            '第三種情況的Process-------------------------------------------------------'
            ' (1) 檢察原 SQL statement中有包括 Order By
            ' (2) 檢察原 SQL statement中有包括 Group By
            ' (1)
            iOrderByPos = InStr(1, strUnformat, " Order By", CompareMethod.Text)

            '(2)
            iGroupByPos = InStr(1, strUnformat, " Group By", CompareMethod.Text)


            ' 判斷已包括的順序條件
            If iOrderByPos > 0 Then
                iKeywordStartPos = iOrderByPos
            End If

            If iGroupByPos > 0 Then
                If iKeywordStartPos < 1 Then
                    iKeywordStartPos = iGroupByPos
                ElseIf iGroupByPos < iKeywordStartPos Then
                    iKeywordStartPos = iGroupByPos
                End If
            End If


            ' 把後面的(需要在Select最後面的 (1)Group By (2)Order By 語句)
            If iKeywordStartPos > 0 Then
                ' Everything before the earliest clause gets the condition, and the clause tail is
                ' re-appended after it. For example, "Select * From T Order By A" with "X=1" gives
                ' "Select * From T Where X=1" followed by the Order By tail.
                strGroupBy = Trim(Left(strUnformat, iKeywordStartPos - 1))
                strOrderBy = " " & Right(strUnformat, Len(strUnformat) - iKeywordStartPos + 1)
            Else
                strGroupBy = Trim(strUnformat)
            End If
            '-------------------------------------------------------'(3)

            ' 檢察原 SQL statement中有沒有包括 Where
            iWherePos = InStr(1, strUnformat, "Where", CompareMethod.Text)

            '-------------------------------------------------------'(2)

            If iWherePos <> 0 Then
                '-----------------------'A
                If UCase(Left(strAdd, 3)) <> "AND" Then
                    strGroupBy = strGroupBy & " And " & strAdd
                Else
                    strGroupBy = strGroupBy & " " & strAdd
                End If
                '-----------------------' 若upper(strCondition)左邊3字不
                ' 是"AND"(略過Where的情況)...

            Else
                '-----------------------'B
                If UCase(Left(strAdd, 3)) = "AND" Then
                    ' The leading three letters are dropped so the condition follows Where
                    ' directly.
                    strGroupBy = strGroupBy & " Where " & Right(strAdd, Len(strAdd) - 3)

                Else
                    strGroupBy = strGroupBy & " Where " & strAdd
                End If
                '-----------------------'
            End If
            '------------------------------------------------------------------------'

            '傳出值並結束
            Return strGroupBy & strOrderBy
            '------------------------------------------------------------------------'
        End If

    End Function
End Module
