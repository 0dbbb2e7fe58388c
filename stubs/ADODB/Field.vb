' Stand-in for the ADODB COM library: ADO Fields and Field over the rows of a Recordset.
Public Class Fields
    Private ReadOnly m_rs As Recordset

    Friend Sub New(ByVal rs As Recordset)
        m_rs = rs
    End Sub

    ' Hidden key columns (KeyInfo) come after the visible ones.
    Public ReadOnly Property Count As Integer
        Get
            Return m_rs.Cols.FindAll(Function(f) Not f.Hidden).Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            If TypeOf Index Is String Then Return Find(CStr(Index))
            Dim i As Integer = CInt(Index)
            If i < 0 OrElse i >= m_rs.Cols.Count OrElse m_rs.Cols(i).Hidden Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            Return m_rs.Cols(i)
        End Get
    End Property

    Friend Function Find(ByVal strName As String) As Field
        strName = strName.Trim().Trim("["c, "]"c)
        Dim f As Field = m_rs.Cols.Find(Function(x) Not x.Hidden AndAlso String.Equals(x.Name, strName, StringComparison.OrdinalIgnoreCase))
        If f Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal. (" & strName & ")")
        Return f
    End Function
End Class

' Converts like the COM object did through its default member Value, e.g. SB_MyVal(rs("x")).
Public Class Field
    Implements IConvertible
    Private ReadOnly m_rs As Recordset
    Friend Ordinal As Integer
    Friend SqlType As String = ""
    Friend BaseTable As String = ""
    Friend BaseColumn As String = ""
    Friend IsKey As Boolean
    Friend IsIdentity As Boolean
    Friend Hidden As Boolean
    Private m_lChunkGen As Integer = -1
    Private m_lChunkPos As Integer
    Private m_lAppendGen As Integer = -1

    Public Property Name As String = ""
    Public Property Type As DataTypeEnum
    ''' <summary>
    ''' DefinedSize, Precision and NumericScale are Friend fields here, not visible outside this
    ''' assembly, whereas ADO's Field exposes them as public properties.
    ''' </summary>
    Friend DefinedSize As Integer
    Friend Precision As Byte
    Friend NumericScale As Byte

    Friend Sub New(ByVal rs As Recordset, ByVal lOrdinal As Integer)
        m_rs = rs
        Ordinal = lOrdinal
    End Sub

    Friend Sub New(ByVal rs As Recordset, ByVal f As Field)
        Me.New(rs, f.Ordinal)
        Name = f.Name : Type = f.Type : DefinedSize = f.DefinedSize : Precision = f.Precision : NumericScale = f.NumericScale
        SqlType = f.SqlType : BaseTable = f.BaseTable : BaseColumn = f.BaseColumn : IsKey = f.IsKey : IsIdentity = f.IsIdentity : Hidden = f.Hidden
    End Sub

    Public Property Value As Object
        Get
            Return m_rs.Cur().Vals(Ordinal)
        End Get
        Set(value As Object)
            If m_rs.LockType = LockTypeEnum.adLockReadOnly Then Throw New InvalidOperationException("Current Recordset does not support updating. This may be a limitation of the provider, or of the selected locktype.")
            Dim r As Recordset.Row = m_rs.Cur()
            r.Vals(Ordinal) = If(value, DBNull.Value)
            r.Dirty(Ordinal) = True
        End Set
    End Property

    Public ReadOnly Property ActualSize As Integer
        Get
            Dim v As Object = Value
            If TypeOf v Is Byte() Then Return CType(v, Byte()).Length
            If IsDBNull(v) Then Return 0
            Dim n As Integer = CStr(v).Length
            Return If(Type = DataTypeEnum.adWChar OrElse Type = DataTypeEnum.adVarWChar OrElse Type = DataTypeEnum.adLongVarWChar, n * 2, n)
        End Get
    End Property

    ' Reads a long field in pieces, from where the previous GetChunk on this record stopped.
    Public Function GetChunk(ByVal Length As Integer) As Object
        Dim v As Object = Value
        If IsDBNull(v) Then Return v
        If m_lChunkGen <> m_rs.Gen Then m_lChunkGen = m_rs.Gen : m_lChunkPos = 0
        Dim lLen As Integer = If(TypeOf v Is Byte(), CType(v, Byte()).Length, CStr(v).Length)
        Dim n As Integer = Math.Min(Length, lLen - m_lChunkPos)
        If n <= 0 Then Return DBNull.Value
        Dim lPos As Integer = m_lChunkPos
        m_lChunkPos += n
        If TypeOf v Is Byte() Then
            Dim b(n - 1) As Byte
            Array.Copy(CType(v, Byte()), lPos, b, 0, n)
            Return b
        End If
        Return CStr(v).Substring(lPos, n)
    End Function

    ' The first AppendChunk after a move or Update replaces the value; the next ones add to it.
    Public Sub AppendChunk(ByVal Data As Object)
        If m_lAppendGen <> m_rs.Gen OrElse IsDBNull(Value) Then
            m_lAppendGen = m_rs.Gen
            Value = Data
        ElseIf TypeOf Value Is Byte() Then
            Value = CType(Value, Byte()).Concat(CType(Data, Byte())).ToArray()
        Else
            Value = CStr(Value) & CStr(Data)
        End If
    End Sub

    Private Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
        Return Convert.GetTypeCode(Value)
    End Function
    Private Function ToBoolean(p As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
        Return Convert.ToBoolean(Value, p)
    End Function
    Private Function ToChar(p As IFormatProvider) As Char Implements IConvertible.ToChar
        Return Convert.ToChar(Value, p)
    End Function
    Private Function ToSByte(p As IFormatProvider) As SByte Implements IConvertible.ToSByte
        Return Convert.ToSByte(Value, p)
    End Function
    Private Function ToByte(p As IFormatProvider) As Byte Implements IConvertible.ToByte
        Return Convert.ToByte(Value, p)
    End Function
    Private Function ToInt16(p As IFormatProvider) As Short Implements IConvertible.ToInt16
        Return Convert.ToInt16(Value, p)
    End Function
    Private Function ToUInt16(p As IFormatProvider) As UShort Implements IConvertible.ToUInt16
        Return Convert.ToUInt16(Value, p)
    End Function
    Private Function ToInt32(p As IFormatProvider) As Integer Implements IConvertible.ToInt32
        Return Convert.ToInt32(Value, p)
    End Function
    Private Function ToUInt32(p As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
        Return Convert.ToUInt32(Value, p)
    End Function
    Private Function ToInt64(p As IFormatProvider) As Long Implements IConvertible.ToInt64
        Return Convert.ToInt64(Value, p)
    End Function
    Private Function ToUInt64(p As IFormatProvider) As ULong Implements IConvertible.ToUInt64
        Return Convert.ToUInt64(Value, p)
    End Function
    Private Function ToSingle(p As IFormatProvider) As Single Implements IConvertible.ToSingle
        Return Convert.ToSingle(Value, p)
    End Function
    Private Function ToDouble(p As IFormatProvider) As Double Implements IConvertible.ToDouble
        Return Convert.ToDouble(Value, p)
    End Function
    Private Function ToDecimal(p As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
        Return Convert.ToDecimal(Value, p)
    End Function
    Private Function ToDateTime(p As IFormatProvider) As Date Implements IConvertible.ToDateTime
        Return Convert.ToDateTime(Value, p)
    End Function
    Private Function ToString1(p As IFormatProvider) As String Implements IConvertible.ToString
        Return Convert.ToString(Value, p)
    End Function
    Private Function ToType(t As System.Type, p As IFormatProvider) As Object Implements IConvertible.ToType
        Return Convert.ChangeType(Value, t, p)
    End Function
End Class
