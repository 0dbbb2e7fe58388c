''' <summary>
''' Holds one condition of a SQL WHERE expression, or a group of nested conditions, and flattens a
''' group into a single parenthesized text. A leaf carries a table, field, comparison mode, value
''' and the connector that joins it to the next sibling. A group carries its children in Conditions.
''' Compute works depth first: each child group is flattened before its parent joins them, so when
''' the parent joins its children each one is a plain leaf whose FieldName may already hold a nested
''' parenthesized expression.
''' </summary>
Public Class Condition
    Private strTableName As String '表名称
    Private strFieldName As String '字段名称
    ''' <summary>
    ''' Written after this condition only when it is not the last in its parent's list, so the last
    ''' child's connector is never emitted.
    ''' </summary>
    Private strCnnMode As String '条件连接方式
    Private strCdtMode As String '条件模式
    Private strCdtVal As String '条件值
    ''' <summary>
    ''' Nothing marks a leaf; Compute sets it to Nothing once the group has been flattened.
    ''' </summary>
    Private oListConditions As List(Of Condition) '条件数组
    Public Property TableName() As String
        Get
            Return strTableName
        End Get
        Set(ByVal Value As String)
            strTableName = Value
        End Set
    End Property
    Public Property FieldName() As String
        Get
            Return strFieldName
        End Get
        Set(ByVal Value As String)
            strFieldName = Value
        End Set
    End Property

    Public Property CnnMode() As String
        Get
            Return strCnnMode
        End Get
        Set(ByVal Value As String)
            strCnnMode = Value
        End Set
    End Property
    Public Property CdtMode() As String
        Get
            Return strCdtMode
        End Get
        Set(ByVal Value As String)
            strCdtMode = Value
        End Set
    End Property
    Public Property CdtVal() As String
        Get
            Return strCdtVal
        End Get
        Set(ByVal Value As String)
            strCdtVal = Value
        End Set
    End Property

    Public Property Conditions() As List(Of Condition)
        Get
            Return oListConditions
        End Get
        Set(ByVal Value As List(Of Condition))
            oListConditions = Value
        End Set
    End Property
    Public Sub New(strMyTableName As String, strMyFieldName As String, strMyCdtMode As String, strMyCdtVal As String, strMyCnnMode As String)
        TableName = strMyTableName
        FieldName = strMyFieldName
        CdtMode = strMyCdtMode
        CdtVal = strMyCdtVal
        CnnMode = strMyCnnMode

    End Sub
    Public Sub New(strMyTableName As String, strMyFieldName As String, strMyCdtMode As String, strMyCdtVal As String, strMyCnnMode As String, oMyList As List(Of Condition))
        TableName = strMyTableName
        FieldName = strMyFieldName
        CdtMode = strMyCdtMode
        CdtVal = strMyCdtVal
        CnnMode = strMyCnnMode
        oListConditions = oMyList
    End Sub
    ''' <summary>
    ''' 条件计算（级联）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Compute() As Boolean
        Dim intII As Integer
        ' A leaf returns True untouched, so calling Compute a second time on a flattened group
        ' does nothing.
        If Not oListConditions Is Nothing Then
            Dim strSQl As String
            strSQl = String.Empty

            ' Child groups must be flattened first; otherwise a child group would still hold its
            ' list and contribute only its current FieldName.
            For Each oCondition As Condition In oListConditions
                If Not oCondition.oListConditions Is Nothing Then
                    If Not oCondition.Compute() Then Return False
                End If
            Next

            strSQl = strSQl & "("

            For intII = 0 To oListConditions.Count - 1

                ' Each item gives [Table.]Field + mode + value with no spaces added; Nothing
                ' compares equal to an empty string here, so either one drops the prefix. Example:
                ' children (T, Age, >, 18, AND) and ('', Name, =, 'x', OR) give (T.Age>18 AND
                ' Name='x'), and the final OR is unused; an empty list gives ().
                strSQl = strSQl & IIf(oListConditions(intII).TableName = "", "", oListConditions(intII).TableName & ".") & oListConditions(intII).FieldName & oListConditions(intII).CdtMode & oListConditions(intII).CdtVal
                If intII < oListConditions.Count - 1 Then
                    strSQl = strSQl & " " & oListConditions(intII).CnnMode & " "
                End If
            Next
            strSQl = strSQl & ")"
            ' Only FieldName is replaced, so a parent emitting this node still prefixes its
            ' TableName and appends its CdtMode and CdtVal around the parentheses.
            Me.FieldName = strSQl
            Me.oListConditions = Nothing
        End If
        Return True
    End Function
End Class
