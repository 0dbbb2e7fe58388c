''' <summary>
''' 数值项位显示控制
''' </summary>
Public Class DisplayColumn

    ''' <summary>
    ''' GetColName reads 0 as the full-container branch and 1, 2/5 and 3/4/6 as the measured
    ''' branches of TransType 3; GetContainerType maps 0 to FCL and any other value to LCL.
    ''' </summary>
    Private lContainerType As Integer    '柜子类型
    Private dCBM As Decimal              '体积
    Private dTON As Decimal              '重量
    Private lPallet As Integer        '托盘数
    ''' <summary>
    ''' GetColName reads 0–3 as the 20GP, 40GP, 40HQ and 45HQ codes, 5 as volume, 6 as weight and 9
    ''' as MIN; other values get no label of their own.
    ''' </summary>
    Private lUnitType As Integer         '单位
    ''' <summary>
    ''' Index 0–4 into cmpName or cmpNameAIR.
    ''' </summary>
    Private lCompareType As Integer       '比较类型
    Private lTransType As Integer         '运输方式
    Private lLevelType As Integer         '等级
    ''' <summary>
    ''' Index into modelName, read only when TransType is 3 and ContainerType is 1.
    ''' </summary>
    Private lModeType As Integer        '模式
    Private lFlag As Integer        '是整箱价还是散货价

    Public Property ContainerType() As Integer
        Get
            Return lContainerType
        End Get
        Set(value As Integer)
            lContainerType = value
        End Set
    End Property

    Public Property CBM() As Decimal
        Get
            Return dCBM
        End Get
        Set(value As Decimal)
            dCBM = value
        End Set
    End Property

    Public Property TON() As Decimal
        Get
            Return dTON
        End Get
        Set(value As Decimal)
            dTON = value
        End Set
    End Property

    Public Property Pallet() As Integer
        Get
            Return lPallet
        End Get
        Set(value As Integer)
            lPallet = value
        End Set
    End Property

    '单位类型
    Public Property UnitType() As Integer
        Get
            Return lUnitType
        End Get
        Set(value As Integer)
            lUnitType = value
        End Set
    End Property
    '比较类型
    Public Property CompareType() As Integer
        Get
            Return lCompareType
        End Get
        Set(value As Integer)
            lCompareType = value
        End Set
    End Property
    '运输类型
    Public Property TransType() As Integer
        Get
            Return lTransType
        End Get
        Set(value As Integer)
            lTransType = value
        End Set
    End Property
    '等级类型
    Public Property LevelType() As Integer
        Get
            Return lLevelType
        End Get
        Set(value As Integer)
            lLevelType = value
        End Set
    End Property
    '模式
    Public Property ModeType() As Integer
        Get
            Return lModeType
        End Get
        Set(value As Integer)
            lModeType = value
        End Set
    End Property
    '是否是普通项位，之外的
    Public Property Flag() As Integer
        Get
            Return lFlag
        End Get
        Set(value As Integer)
            lFlag = value
        End Set
    End Property
    ''' <summary>
    ''' Builds a column header from TransType, UnitType, ContainerType, CompareType and ModeType,
    ''' ending with a bracketed suffix that is [1200/1] only for the TransType 3 volume and weight
    ''' labels. When no branch returns, as for a TransType outside 0–4, the function yields Nothing.
    ''' </summary>
    Public Function GetColName() As String
        Select Case lTransType
            Case 0 '海运
                If lUnitType = 0 Then Return "20GP[1000/1]"
                If lUnitType = 1 Then Return "40GP[1000/1]"
                If lUnitType = 2 Then Return "40HQ[1000/1]"
                If lUnitType = 3 Then Return "45HQ[1000/1]"
                If lUnitType = 5 Then Return "CBM[1000/1]"
                If lUnitType = 6 Then Return "TON[1000/1]"
                If lUnitType = 9 Then Return "MIN[1000/1]"
                Return "[1000/1]"
            Case 1 '空运
                ' MIN is checked first, so it overrides the weight label.
                If lUnitType = 9 Then Return "MIN[1000/1]"

                Dim strAIR As String = cmpNameAIR(lCompareType)
                ' Whole weights go through Int so the number prints without a fractional part. For
                ' example, CompareType 0 with TON 45 gives "+45[1000/1]", and CompareType 3 with
                ' TON 45.5 gives "-45.5[1000/1]".
                If Int(TON) = TON Then
                    Return strAIR & Int(TON) & "[1000/1]"
                Else
                    Return strAIR & TON & "[1000/1]"
                End If
            Case 2 '快递
                ' The comparison symbol is used only by the UnitType 5 label below. For example,
                ' CompareType 1 with CBM 2.5 gives ">=2.5 CBM[1000/1]".
                Dim strEXP As String = cmpName(lCompareType)
                If lUnitType = 0 Then Return "20GP[1000/1]"
                If lUnitType = 1 Then Return "40GP[1000/1]"
                If lUnitType = 2 Then Return "40HQ[1000/1]"
                If lUnitType = 3 Then Return "45HQ[1000/1]"
                If lUnitType = 5 Then
                    If Int(CBM) = CBM Then
                        Return strEXP & Int(CBM) & " CBM[1000/1]"
                    Else
                        Return strEXP & CBM & " CBM[1000/1]"
                    End If
                End If
                If lUnitType = 9 Then Return "MIN[1000/1]"
                Return "[1000/1]"
            Case 3 '铁路和汽运
                ' MIN is tested before ContainerType, so it wins for every container type.
                If lUnitType = 9 Then Return "MIN[1000/1]"

                If lContainerType = 0 Then '整箱
                    If lUnitType = 0 Then Return "20GP[1000/1]"
                    If lUnitType = 1 Then Return "40GP[1000/1]"
                    If lUnitType = 2 Then Return "40HQ[1000/1]"
                    If lUnitType = 3 Then Return "45HQ[1000/1]"
                    Return "[1000/1]"
                End If

                If lContainerType = 1 Then '普柜
                    Dim strCmt As String = cmpName(lCompareType)
                    ' The mode prefix comes before the comparison. For example, ModeType 5,
                    ' CompareType 3, UnitType 6 and TON 20 give "17.5M<20 TON[1200/1]".
                    Dim strView As String = modelName(lModeType)
                    If lUnitType = 5 Then
                        If Int(CBM) = CBM Then
                            Return strView & strCmt & Int(CBM) & " CBM[1200/1]"
                        Else
                            Return strView & strCmt & CBM & " CBM[1200/1]"
                        End If
                    ElseIf lUnitType = 6 Then
                        If Int(TON) = TON Then
                            Return strView & strCmt & Int(TON) & " TON[1200/1]"
                        Else
                            Return strView & strCmt & TON & " TON[1200/1]"
                        End If
                    End If
                End If

                If lContainerType = 2 Or lContainerType = 5 Then '高柜 平柜
                    Dim strEXP As String = cmpName(lCompareType)
                    If lUnitType = 5 Then
                        If Int(CBM) = CBM Then
                            ' A zero quantity is left out of the label. For example, CompareType 4
                            ' with CBM 0 gives "<= CBM[1200/1]".
                            Return strEXP & IIf(CBM = 0, "", Int(CBM)) & " CBM[1200/1]"
                        Else
                            Return strEXP & IIf(CBM = 0, "", CBM) & " CBM[1200/1]"
                        End If
                    ElseIf lUnitType = 6 Then
                        If Int(TON) = TON Then
                            Return strEXP & IIf(TON = 0, "", Int(TON)) & " TON[1200/1]"
                        Else
                            Return strEXP & IIf(TON = 0, "", TON) & " TON[1200/1]"
                        End If
                    End If
                End If

                ' Unlike the 2/5 branch, zero is printed here, so CompareType 0 with CBM 0 gives
                ' ">0 CBM[1200/1]".
                If lContainerType = 3 Or lContainerType = 4 Or lContainerType = 6 Then '框架
                    Dim strEXP As String = cmpName(lCompareType)
                    If lUnitType = 5 Then
                        If Int(CBM) = CBM Then
                            Return strEXP & Int(CBM) & " CBM[1200/1]"
                        Else
                            Return strEXP & CBM & " CBM[1200/1]"
                        End If
                    ElseIf lUnitType = 6 Then
                        If Int(TON) = TON Then
                            Return strEXP & Int(TON) & " TON[1200/1]"
                        Else
                            Return strEXP & TON & " TON[1200/1]"
                        End If
                    End If
                End If
            Case 4 '仓租

                ' Warehouse rent labels ignore every other field.
                Return "[1000/1]"
        End Select
    End Function
    Public Function GetContainerType() As String
        If lContainerType = 0 Then
            Return "FCL"
        End If
        Return "LCL"
    End Function
    ''' <summary>
    ''' ModeType 0 and unknown values add no prefix.
    ''' </summary>
    Private Function modelName(cmpType As Integer) As String
        Select Case cmpType
            Case 0 : Return ""
            Case 1 : Return "20GP"
            Case 2 : Return "40GP"
            Case 3 : Return "40HQ"
            Case 4 : Return "45HQ"
            Case 5 : Return "17.5M"
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Without a Case Else, an unknown CompareType returns Nothing, which adds nothing when
    ''' concatenated into a label.
    ''' </summary>
    Private Function cmpName(cmpType As Integer) As String
        Select Case cmpType
            Case 0 : Return ">" '大于
            Case 1 : Return ">=" '大于等于
            Case 2 : Return "=" '等于
            Case 3 : Return "<" '小于
            Case 4 : Return "<=" '小于等于
        End Select
    End Function
    ''' <summary>
    ''' Strict and inclusive comparisons collapse to one sign, so an air label cannot tell 0 from 1
    ''' or 3 from 4, and unknown values add nothing.
    ''' </summary>
    Private Function cmpNameAIR(cmpType As Integer) As String
        Select Case cmpType
            Case 0 : Return "+" '大于
            Case 1 : Return "+" '大于等于
            Case 2 : Return "=" '等于
            Case 3 : Return "-" '小于
            Case 4 : Return "-" '小于等于
            Case Else : Return ""
        End Select
    End Function
End Class
