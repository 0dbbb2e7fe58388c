''' <summary>
''' Collects standalone string helpers: money amounts in English words or Chinese capital numerals,
''' incrementing a document number whose tail is digits or letters, counting the numbers between two
''' such strings, fixed-width padding, reading and counting delimited items, and Base64 over code
''' page 936 with '*' standing for '+'. It also turns Chinese text into pinyin initials.
''' FC_AddStringCount chooses between the digit and letter increment helpers by the last character.
''' FC_ConvertNumToChinese builds its text one digit at a time through ConvertChar, and
''' GetAWErrorValue decodes a stored setting with FC_Base64Decode. The only state kept between calls
''' is the English converter's static word tables, filled on its first call.
''' </summary>
Module modCommonNew

    '/////////////////////////////////////
    '数字转换成英文（英文大写）
    '时间：2001年10月31日
    '/////////////////////////////////////
    Public Function FC_ConvertNumToEnglish(ByVal dblVal As Double) As String
        ' Builds the words from right to left: cents first as an "and NN/100" suffix, then each
        ' digit of the whole part is put in front according to its place within a group of three.
        ' 1234 gives "ONE THOUSAND, TWO HUNDRED AND THIRTY-FOUR " with a trailing space, and 200
        ' gives "TWO HUNDRED".
        Dim blnAfterTen, blnNoZeros As Boolean
        Dim i As Short
        Dim mntDecimals As Integer
        Dim mOneDigit, mPosition As Short
        Dim mresult, mWord, mTemp As String
        ' Static tables keep their contents between calls, so sbln_InitFlag fills them only once.
        ' maryTens holds unit words, maryTeens ten to nineteen, maryHundreds the multiples of ten,
        ' and maryPowers the group names indexed by digit position \ 3.
        Static maryTens(9) As String
        Static maryTeens(9) As String
        Static maryHundreds(9) As String
        Static maryPowers(4) As String
        Static sbln_InitFlag As Boolean

        mresult = ""
        mTemp = ""
        mWord = ""
        If sbln_InitFlag = False Then
            sbln_InitFlag = True
            maryTens(0) = "zero"
            maryTens(1) = "one"
            maryTens(2) = "two"
            maryTens(3) = "three"
            maryTens(4) = "four"
            maryTens(5) = "five"
            maryTens(6) = "six"
            maryTens(7) = "seven"
            maryTens(8) = "eight"
            maryTens(9) = "nine"

            maryTeens(0) = "ten"
            maryTeens(1) = "eleven"
            maryTeens(2) = "twelve"
            maryTeens(3) = "thirteen"
            maryTeens(4) = "fourteen"
            maryTeens(5) = "fifteen"
            maryTeens(6) = "sixteen"
            maryTeens(7) = "seventeen"
            maryTeens(8) = "eighteen"
            maryTeens(9) = "nineteen"

            maryHundreds(0) = ""
            maryHundreds(1) = "ten"
            maryHundreds(2) = "twenty"
            maryHundreds(3) = "thirty"
            maryHundreds(4) = "forty"
            maryHundreds(5) = "fifty"
            maryHundreds(6) = "sixty"
            maryHundreds(7) = "seventy"
            maryHundreds(8) = "eighty"
            maryHundreds(9) = "ninety"

            maryPowers(0) = ""
            maryPowers(1) = "thousand"
            maryPowers(2) = "million"
            maryPowers(3) = "billion"
            maryPowers(4) = "trillion"
        End If
        On Error GoTo mErrorHandle

        ' The fraction becomes whole hundredths rounded half up. 12.5 gives 50 and "and 50/100",
        ' 12.05 gives "and 5/100" through the one-digit mask, and a fraction that rounds to 0 adds
        ' nothing.
        If InStr(Str(dblVal), ".") > 0 Then
            mntDecimals = Int((dblVal - Int(dblVal)) * 100 + 0.5)
            If mntDecimals >= 1 Then
                If mntDecimals >= 10 Then
                    mresult = "and " + Format((dblVal - Int(dblVal)) * 100, "00") + "/100"
                Else
                    mresult = "and " + Format((dblVal - Int(dblVal)) * 100, "0") + "/100"
                End If
            End If
        End If

        ' Assigning to a String gives the decimal digits of the whole part, which the loop reads
        ' by position.
        mTemp = Int(dblVal)

        blnAfterTen = True
        i = Len(mTemp)
        ' mPosition counts places from the right starting at 1, so mPosition Mod 3 is 1 for units,
        ' 2 for tens and 0 for hundreds within each group of three.
        While i >= 1
            mOneDigit = Val(Mid(mTemp, i, 1))
            mPosition = Len(mTemp) - i + 1
            Select Case mPosition Mod 3
                Case 1
                    blnNoZeros = True
                    If i = 1 Then
                        mWord = maryTens(mOneDigit) + " "
                    Else
                        ' A tens digit of 1 makes a teen word from the units digit, and the extra
                        ' decrement skips that tens digit, so Case 2 never adds a tens word for
                        ' it.
                        If Mid(mTemp, i - 1, 1) = "1" Then
                            mWord = maryTeens(mOneDigit) + " "
                            i = i - 1
                        Else
                            If mOneDigit > 0 Then
                                mWord = maryTens(mOneDigit) + " "
                            Else
                                ' A zero units digit adds no word. blnNoZeros stays False only
                                ' when the tens and hundreds of the group are also zero, so an
                                ' all-zero group gets no power name: 1000000 reads "one million",
                                ' not "one million thousand".
                                blnNoZeros = False
                                If Mid(mTemp, i - 1, 1) <> "0" Then
                                    blnNoZeros = True
                                Else
                                    If i > 2 Then
                                        If Mid(mTemp, i - 2, 1) <> "0" Then
                                            blnNoZeros = True
                                        End If
                                    End If
                                End If
                                mWord = ""
                            End If
                        End If
                    End If
                    ' Group names start at position 4: 4 \ 3 = 1 gives thousand, 7 gives million,
                    ' 10 billion and 13 trillion. blnAfterTen stays True until a lower group has
                    ' produced words, so the name is followed by a space when nothing smaller
                    ' follows and by a comma otherwise, as in "one thousand " versus "one
                    ' thousand, two hundred".
                    If blnNoZeros Then
                        If mPosition > 1 Then
                            mWord = mWord + maryPowers(mPosition \ 3)
                            If blnAfterTen Then
                                mWord = mWord + " "
                            Else
                                mWord = mWord + ", "
                            End If
                        End If
                        blnAfterTen = False
                    End If
                    mresult = mWord + mresult
                Case 2
                    ' Mid(mTemp, i + 1, 1) is the units digit of the same group. A non-zero one
                    ' gives a hyphen, as in "thirty-four", and a zero gives "thirty ".
                    If mOneDigit > 0 Then
                        If Mid(mTemp, i + 1, 1) <> "0" Then
                            mresult = maryHundreds(mOneDigit) + "-" + mresult
                        Else
                            mresult = maryHundreds(mOneDigit) + " " + mresult
                        End If
                    End If
                Case 0
                    ' Each hundreds word carries " and " ahead of the lower part; if nothing
                    ' follows, the step after the loop removes the trailing "and ".
                    If mOneDigit > 0 Then
                        mresult = maryTens(mOneDigit) + " hundred and " + mresult
                    End If
            End Select
            i = i - 1
        End While

        ' A result ending in "thousand " also ends in "and ", so the five-character check keeps
        ' such endings, while a dangling "two hundred and " is cut to "two hundred".
        If Right(mresult, 5) = "sand " Then
        Else
            If Right(mresult, 4) = "and " Then mresult = Left(mresult, Len(mresult) - 4)
        End If

        mresult = UCase(Left(mresult, 1)) + Mid(mresult, 2)

mErrorHandleResume:
        FC_ConvertNumToEnglish = UCase(mresult)
        Exit Function

' Any runtime fault after On Error jumps here. Because the resume point upper-cases the text, the
' caller receives "#ERROR#".
mErrorHandle:
        mresult = "#Error#"
        Resume mErrorHandleResume

    End Function

    '/////////////////////////////////////
    '数字转换成中文函数（小写）
    '时间：2001年10月24日
    '/////////////////////////////////////
    Private Function ConvertChar(ByVal mvalue As Integer, ByVal mbit As Short) As String
        ' Returns the financial numeral for one digit followed by the unit for its place mbit,
        ' where place 1 is the millions digit and 9 the hundredths. A zero digit gets no unit. It
        ' returns "万" at place 3 and "元" at place 7 so the caller can still close those groups,
        ' and "零" elsewhere.
        Dim mresult As String = ""
        Dim mpos As String = ""

        Select Case mvalue
            Case 9
                mresult = "玖"
            Case 8
                mresult = "捌"
            Case 7
                mresult = "柒"
            Case 6
                mresult = "陆"
            Case 5
                mresult = "伍"
            Case 4
                mresult = "肆"
            Case 3
                mresult = "叁"
            Case 2
                mresult = "贰"
            Case 1
                mresult = "壹"

            Case 0
                If mbit = 3 Then
                    mresult = "万"
                ElseIf mbit = 7 Then
                    mresult = "元"
                Else
                    mresult = "零"
                End If
        End Select

        ' Places 1 and 2 share their unit names with 5 and 6. The 万 that completes them comes from
        ' place 3, either with its digit or as the bare zero marker.
        If Not mvalue = 0 Then
            Select Case mbit
                Case 9
                    mpos = "分"
                Case 8
                    mpos = "角"
                Case 7
                    mpos = "圆"
                Case 6
                    mpos = "拾"
                Case 5
                    mpos = "佰"
                Case 4
                    mpos = "仟"
                Case 3
                    mpos = "万"
                Case 2
                    mpos = "拾"
                Case 1
                    mpos = "佰"
                Case Else
                    mpos = ""
            End Select
        End If

        mresult = mresult & mpos
        ConvertChar = mresult
        Exit Function

    End Function

    '/////////////////////////////////////
    '数字转换成中文函数（小写）
    '时间：2001年10月24日
    '/////////////////////////////////////

    Public Function FC_ConvertNumToChinese(ByVal minput As Double) As String

        ' Splits the absolute value into nine digits, t(1) for millions down to t(9) for
        ' hundredths, and writes each through ConvertChar. Values of ten million or more return
        ' the too-large message instead, and zero returns just "整". For example, 1005.3 gives
        ' 壹仟零伍圆叁角整.
        Dim mrtn As String = ""
        Dim t(9) As Integer
        Dim i As Short
        Dim mflag, bok As Boolean
        Dim mvalue As String
        Dim msign As String = ""

        msign = ""
        If minput < 0 Then
            msign = "负"
        End If
        minput = Math.Abs(minput)

        mflag = False
        bok = False

        ' The small addition lifts values stored just below a hundredth, such as 0.29 held as
        ' 0.28999..., so that Int does not drop a fen.
        minput = minput + 0.0001

        t(1) = Int(minput / 1000000)
        If t(1) < 10 Then
            t(2) = Int((minput - t(1) * 1000000) / 100000)
            t(3) = Int((minput - t(1) * 1000000 - t(2) * 100000) / 10000)
            t(4) = Int((minput - t(1) * 1000000 - t(2) * 100000 - t(3) * 10000) / 1000)

            t(5) = Int((minput - t(1) * 1000000 - t(2) * 100000 - t(3) * 10000 - t(4) * 1000) / 100)
            t(6) = Int((minput - t(1) * 1000000 - t(2) * 100000 - t(3) * 10000 - t(4) * 1000 - t(5) * 100) / 10)
            t(7) = Int(minput - t(1) * 1000000 - t(2) * 100000 - t(3) * 10000 - t(4) * 1000 - t(5) * 100 - t(6) * 10)
            t(8) = Int((minput - Int(minput)) * 10)
            t(9) = Int((minput - Int(minput)) * 100) - t(8) * 10

            ' mflag turns True at the first non-zero digit, so leading zeros write nothing. After
            ' that, a zero at place 3 or 7 still writes 万 or 元, and bok makes the next non-zero
            ' digit start with a single 零, however many zeros came between.
            For i = 1 To 9
                If t(i) = 0 Then '如果当前位的数字是零的话
                    If mflag Then '并且前面已经出现过一个非零的数字，那么当前位可读
                        If i = 3 Or i = 7 Then
                            mvalue = ConvertChar(t(i), i)
                            mrtn = mrtn + mvalue
                        End If
                        mflag = True
                        bok = True
                    End If

                Else
                    If bok Then
                        mvalue = "零"
                        mrtn = mrtn + mvalue
                    End If
                    mvalue = ConvertChar(t(i), i)
                    mrtn = mrtn + mvalue
                    mflag = True
                    bok = False
                End If
            Next
            ' 整 is added whenever the fen digit is zero, even when a 角 digit was written.
            If t(9) = 0 Then
                mrtn = mrtn + "整"
            End If
            FC_ConvertNumToChinese = msign + mrtn
        Else
            FC_ConvertNumToChinese = "数值太大，不可转换"
        End If
    End Function

    '标书分给单号递增函数ADD 20090720
    Public Function FC_AddStringCount(ByVal strOne As String, Optional ByVal lAddCount As Integer = 1) As String
        ' Trims and dispatches on the last character: a digit goes to FC_AddStringCountNum, and
        ' anything else, including an empty string, goes to FC_AddStringCountStr. Any exception
        ' yields an empty string.
        Dim strTemp As String = ""
        Dim strRight As String = ""
        strOne = Trim(strOne)
        Try
            If Right(strOne, 1) >= "0" And Right(strOne, 1) <= "9" Then
                Return FC_AddStringCountNum(strOne, lAddCount)
            Else
                Return FC_AddStringCountStr(strOne, lAddCount)
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    '标书分给单号递增函数ADD 20090720
    Public Function FC_AddStringCountNum(ByVal strOne As String, ByVal lAddCount As Integer) As String
        ' Splits the value into the text before its trailing digit run and the run itself, then
        ' adds lAddCount to the run's number; "AB012" with 1 gives "AB013".
        Dim strLeft As String = ""
        Dim strRight As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim lStart As Integer
        Try
            strOne = Trim(strOne)
            i = Len(strOne)
            ' Walks left while characters are digits, leaving i at the last non-digit, or at 0
            ' when the whole value is digits.
            While i >= 1
                If Mid(strOne, i, 1) >= "0" And Mid(strOne, i, 1) <= "9" Then
                    i = i + 0
                Else
                    Exit While
                End If
                i = i - 1
            End While
            lStart = Val(Mid(strOne, i + 1, Len(strOne) - i))
            strLeft = Left(strOne, i)
            ' Zero padding keeps the run's width: "T0099" plus 1 gives "T0100". An all-9 run
            ' gets the plain sum instead, so "A99" gives "A100", and Format widens when the sum needs
            ' more digits.
            If lStart < Math.Pow(10, Len(strOne) - i) - 1 Then
                lStart = lStart + lAddCount
                For j = 1 To Len(strOne) - i
                    strRight = strRight & "0"
                Next
                strRight = Format(lStart, strRight)
            Else
                strRight = (lStart + lAddCount).ToString()
            End If
            Return strLeft & strRight
        Catch ex As Exception
            Return ""
        End Try
    End Function

    '标书分给单号递增函数ADD 20090720
    Public Function FC_AddStringCountStr(ByVal strOne As String, ByVal lAddCount As Integer) As String
        ' Treats the characters after the last digit, '*' or '-' as a letter counter and advances
        ' it lAddCount times, each step like adding one in base 26: "X-AZ" gives "X-BA" and "ZZ"
        ' gives "AAA". An empty value gives "A".
        Dim strLeft As String = ""
        Dim strRight As String = "'"
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Try
            strOne = Trim(strOne)
            i = Len(strOne)
            While i >= 1
                If Mid(strOne, i, 1) >= "0" And Mid(strOne, i, 1) <= "9" Or Mid(strOne, i, 1) = "*" Or Mid(strOne, i, 1) = "-" Then
                    Exit While
                End If
                i = i - 1
            End While
            strRight = Mid(strOne, i + 1, Len(strOne) - i)
            strLeft = Left(strOne, i)
            For k = 1 To lAddCount
                ' A last letter from A to Y is replaced by the next letter in upper case, so "ab"
                ' becomes "aC". A last character that is not a letter gets "A" appended.
                If UCase(Right(strRight, 1)) >= "A" And UCase(Right(strRight, 1)) < "Z" Then
                    strRight = Left(strRight, strRight.Length - 1) & Chr(Asc(UCase(Right(strRight, 1))) + 1)
                ElseIf UCase(Right(strRight, 1)) = "Z" Then
                    j = strRight.Length
                    ' The j >= 1 guard stops the scan before Mid would be called with position 0.
                    ' j then marks the rightmost non-Z, which is bumped while every Z after it
                    ' becomes A.
                    While j >= 1 AndAlso UCase(Mid(strRight, j, 1)) = "Z"
                        j = j - 1
                    End While
                    If j >= 1 Then
                        strRight = Left(strRight, j - 1) & Chr(Asc(UCase(Mid(strRight, j, 1))) + 1) & New String("A"c, strRight.Length - j)
                    Else
                        strRight = New String("A"c, strRight.Length + 1)
                    End If
                Else
                    strRight = strRight & "A"
                End If
            Next
            Return strLeft & strRight
        Catch ex As Exception
            Return ""
        End Try
    End Function

    '标书分给单号递增函数ADD 20090720
    Public Function FC_GetTwoStringSubstractCount(ByVal strOne As String, ByVal strTwo As String) As Integer
        ' Reads the trailing digit run of each string and returns the inclusive count from the
        ' first number to the second: "T0005" and "T0012" give 8. A string with no trailing digits
        ' counts as 0, and a second number below the first gives zero or a negative result.
        Dim i As Integer
        Dim lStartOne As Integer
        Dim lStartTwo As Integer
        i = Len(strOne)
        While i >= 1
            If Mid(strOne, i, 1) >= "0" And Mid(strOne, i, 1) <= "9" Then
                i = i + 0
            Else
                Exit While
            End If
            i = i - 1
        End While
        lStartOne = Val(Mid(strOne, i + 1, Len(strOne) - i))

        i = Len(strTwo)
        While i >= 1
            If Mid(strTwo, i, 1) >= "0" And Mid(strTwo, i, 1) <= "9" Then
                i = i + 0
            Else
                Exit While
            End If
            i = i - 1
        End While
        lStartTwo = Val(Mid(strTwo, i + 1, Len(strTwo)))
        Return lStartTwo - lStartOne + 1
    End Function

    '/////////////////////////////////////////////'
    ' 子程序说明：固定字符串长度为指定的字符长度 '
    ' 时间：2001年11月22日                        '
    '/////////////////////////////////////////////'
    Public Function FC_StringFixLength(ByVal strValue As String, ByVal lLen As Integer, ByVal AddSpace As Boolean) As String
        ' After trimming, a longer value is cut to lLen characters. A shorter one is padded with
        ' spaces on the right up to lLen only when AddSpace is True; otherwise it comes back
        ' shorter than lLen.
        Dim strTemp As String = ""
        Dim i As Integer
        strValue = strValue.Trim
        If strValue.Length >= lLen Then
            strTemp = Left(strValue, lLen)
        Else
            If AddSpace Then
                For i = 1 To lLen - strValue.Length
                    strTemp = strTemp & " "
                Next i
                strTemp = strValue & strTemp
            Else
                strTemp = strValue
            End If

        End If
        Return strTemp
    End Function

    ''' <summary>
    ''' Returns the 1-based item lItemIndex of a strDiv-delimited list by cutting items off the
    ''' front one at a time: "a,b,c" with index 2 gives "b", and "a,,b" with index 2 gives "". An
    ''' index past the last item, or below 1, returns the last item.
    ''' </summary>
    Public Function FC_SeperateGetItem(ByVal strSeperate As String, ByVal lItemIndex As Integer, Optional ByVal strDiv As String = ",") As String
        Dim strTemp As String = ""
        Dim i As Integer
        Dim j As Integer
        j = 1
        ' The loop runs until InStr finds no more delimiters, so the last item is taken with j = 0
        ' and the loop ends after it.
        While j
            j = InStr(strSeperate, strDiv)
            If j > 0 Then
                strTemp = Left(strSeperate, j - 1)
                ' Removes j - 1 + Len(strDiv) characters, so both the item and the whole delimiter
                ' go, even for a delimiter longer than one character.
                strSeperate = Right(strSeperate, Len(strSeperate) - j - (Len(strDiv) - 1))
            Else
                strTemp = strSeperate
            End If
            i = i + 1
            If lItemIndex = i Then
                Exit While
            End If
        End While
        Return strTemp
    End Function

    ''' <summary>
    ''' Counts items as the number of delimiters plus one after trimming, so "a,b,c" gives 3, "a,"
    ''' gives 2, and an empty or blank string gives 0.
    ''' </summary>
    Public Function FC_SeperateGetCount(ByVal strSeperate As String, Optional ByVal strDiv As String = ",") As Integer
        Dim j As Integer
        Dim lCount As Integer

        strSeperate = Trim(strSeperate)
        If strSeperate = "" Then
            Return 0
        End If

        j = 1
        While j
            j = InStr(strSeperate, strDiv)
            ' When no delimiter is left, j is 0 and the string is kept whole; that final pass
            ' counts the last item before the loop ends.
            strSeperate = Right(strSeperate, Len(strSeperate) - j)

            lCount = lCount + 1
        End While
        Return lCount
    End Function

    ''' <summary>
    ''' Returns the text before the first "/", so "12/3" gives "12". A value without "/" gives an
    ''' empty string, not the value itself.
    ''' </summary>
    Public Function FC_GetNo(ByVal strValue As String) As String
        Dim i As Integer
        i = InStr(strValue, "/")
        If i > 0 Then
            strValue = Left(strValue, i - 1)
        Else
            strValue = ""
        End If

        Return strValue
    End Function

    ''' <summary>
    ''' Encodes the code page 936 bytes of the value as Base64 and writes '*' in place of '+';
    ''' FC_Base64Decode reverses both steps.
    ''' </summary>
    Public Function FC_Base64Encode(ByVal strValue As String) As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(936)
        Dim toEncodeData() As Byte = enc.GetBytes(strValue)

        ' The bytes come from the untrimmed value, so Trim only decides emptiness. A
        ' whitespace-only value returns an empty string, and any other value keeps its surrounding
        ' spaces in the encoding.
        strValue = Trim(strValue)

        If Len(strValue) > 0 Then
            FC_Base64Encode = System.Convert.ToBase64String(toEncodeData)
            FC_Base64Encode = Replace(FC_Base64Encode, "+", "*")
        Else
            FC_Base64Encode = ""
        End If
    End Function

    Public Function FC_Base64Decode(ByVal strValue As String) As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(936)

        strValue = Trim(strValue)
        ' Before decoding, '*' is turned back into '+'. Text that is not valid Base64 makes
        ' Convert.FromBase64String throw a FormatException, which reaches the caller.
        strValue = Replace(strValue, "*", "+")

        If Len(strValue) > 0 Then
            FC_Base64Decode = enc.GetString(System.Convert.FromBase64String(strValue))
        Else
            FC_Base64Decode = ""
        End If
    End Function

    ''' <summary>
    ''' Reads system setting 10012, decodes it with FC_Base64Decode and returns the number that Val
    ''' reads from its last two characters, which is 0 when they start with a non-digit. An empty
    ''' setting returns 0. Any exception, such as a failed decode, is passed to G_WriteDebug with
    ''' the method name and also gives 0.
    ''' </summary>
    Public Function GetAWErrorValue() As Integer
        Dim iValue As Integer = 0
        Try
            Dim strTemp As String = DBSys_GetSystemSetMemory(10012)
            If strTemp.Length > 0 Then
                strTemp = FC_Base64Decode(strTemp)
                iValue = Val(Right(strTemp, 2))
            End If
        Catch ex As Exception
            G_WriteDebug("GetAWErrorValue", ex.Message)
        End Try
        Return iValue
    End Function

    ''' <summary>
    ''' Maps each character to one capital letter. A character whose Asc code is positive is kept
    ''' and upper-cased. Others are placed by comparing their code with the codes of the first
    ''' characters of each pinyin initial. No range exists for I, U or V, every code from 匝's upward
    ''' gives Z, and a code not above 0 and below 啊's adds nothing. Any exception returns an empty
    ''' string.
    ''' </summary>
    Public Function FC_ConvertHZ2PY(strHZ As String) As String
        Try
            Dim i As Integer
            Dim strV As String = ""
            Dim strTemp As String = ""
            Dim strResult As String = ""

            For i = 1 To Len(strHZ)
                strV = Mid(strHZ, i, 1)
                strTemp = ""
                ' The ranges hold only where the ANSI code page that Asc uses orders these
                ' characters by pronunciation, as GB2312 does for its common characters.
                If Asc(strV) > 0 Then
                    strTemp = UCase(strV)
                ElseIf Asc(strV) >= Asc("啊") And Asc(strV) < Asc("芭") Then
                    strTemp = "A"
                ElseIf Asc(strV) >= Asc("芭") And Asc(strV) < Asc("擦") Then
                    strTemp = "B"
                ElseIf Asc(strV) >= Asc("擦") And Asc(strV) < Asc("搭") Then
                    strTemp = "C"
                ElseIf Asc(strV) >= Asc("搭") And Asc(strV) < Asc("蛾") Then
                    strTemp = "D"
                ElseIf Asc(strV) >= Asc("蛾") And Asc(strV) < Asc("发") Then
                    strTemp = "E"
                ElseIf Asc(strV) >= Asc("发") And Asc(strV) < Asc("噶") Then
                    strTemp = "F"
                ElseIf Asc(strV) >= Asc("噶") And Asc(strV) < Asc("哈") Then
                    strTemp = "G"
                ElseIf Asc(strV) >= Asc("哈") And Asc(strV) < Asc("击") Then
                    strTemp = "H"
                ElseIf Asc(strV) >= Asc("击") And Asc(strV) < Asc("喀") Then
                    strTemp = "J"
                ElseIf Asc(strV) >= Asc("喀") And Asc(strV) < Asc("垃") Then
                    strTemp = "K"
                ElseIf Asc(strV) >= Asc("垃") And Asc(strV) < Asc("妈") Then
                    strTemp = "L"
                ElseIf Asc(strV) >= Asc("妈") And Asc(strV) < Asc("拿") Then
                    strTemp = "M"
                ElseIf Asc(strV) >= Asc("拿") And Asc(strV) < Asc("哦") Then
                    strTemp = "N"
                ElseIf Asc(strV) >= Asc("哦") And Asc(strV) < Asc("啪") Then
                    strTemp = "O"
                ElseIf Asc(strV) >= Asc("啪") And Asc(strV) < Asc("期") Then
                    strTemp = "P"
                ElseIf Asc(strV) >= Asc("期") And Asc(strV) < Asc("然") Then
                    strTemp = "Q"
                ElseIf Asc(strV) >= Asc("然") And Asc(strV) < Asc("撒") Then
                    strTemp = "R"
                ElseIf Asc(strV) >= Asc("撒") And Asc(strV) < Asc("塌") Then
                    strTemp = "S"
                ElseIf Asc(strV) >= Asc("塌") And Asc(strV) < Asc("挖") Then
                    strTemp = "T"
                ElseIf Asc(strV) >= Asc("挖") And Asc(strV) < Asc("昔") Then
                    strTemp = "W"
                ElseIf Asc(strV) >= Asc("昔") And Asc(strV) < Asc("压") Then
                    strTemp = "X"
                ElseIf Asc(strV) >= Asc("压") And Asc(strV) < Asc("匝") Then
                    strTemp = "Y"
                ElseIf Asc(strV) >= Asc("匝") Then
                    strTemp = "Z"
                End If
                strResult = strResult + strTemp
            Next
            Return strResult
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Module
