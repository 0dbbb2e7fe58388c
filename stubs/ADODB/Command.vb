' Stand-in for the ADODB COM library: ADO Command, Parameters and Parameter, run through System.Data.SqlClient.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class Command
    Private m_conn As Connection
    Public Property CommandText As String = ""
    Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
    Public ReadOnly Property Parameters As New Parameters
    ' Set by a caller, it replaces the connection's timeout for this command.
    Public Property CommandTimeout As Integer?

    Public Property ActiveConnection As Object
        Get
            Return m_conn
        End Get
        Set(value As Object)
            If TypeOf value Is String Then
                m_conn = New Connection()
                m_conn.Open(CStr(value))
            Else
                m_conn = CType(value, Connection)
            End If
        End Set
    End Property

    Public Function CreateParameter(Optional ByVal Name As String = "", Optional ByVal Type As DataTypeEnum = DataTypeEnum.adEmpty, Optional ByVal Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
        Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
    End Function

    ' A procedure (adCmdStoredProc, or the ODBC form {call X(?,?)}) runs as EXEC X @P0, @P1: parameters
    ' bind by position (ADO's NamedParameters is off); ? markers of a text command take them in order.
    Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByRef Parameters As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
        ' The Parameters and Options arguments are ignored in this stub. In ADO, Parameters is an
        ' array of values that replace those of the Parameters collection for this call, and
        ' Options tells how CommandText is to be read.
        Dim strProc As String = Nothing
        Dim m As Match = Regex.Match(CommandText, "^\s*\{\s*(\?\s*=\s*)?call\s+([^\s\(\}]+)", RegexOptions.IgnoreCase)
        If m.Success Then strProc = m.Groups(2).Value
        If CommandType = CommandTypeEnum.adCmdStoredProc Then strProc = CommandText
        Dim cmd As SqlCommand = m_conn.NewCommand("")
        If CommandTimeout.HasValue Then cmd.CommandTimeout = CommandTimeout.Value
        Dim lst As New List(Of String)
        Dim strRet As String = ""
        For i As Integer = 0 To Me.Parameters.Count - 1
            Dim p As Parameter = Me.Parameters(i)
            Dim sp As SqlParameter = cmd.Parameters.Add(p.ToSql("@P" & i))
            If p.Direction = ParameterDirectionEnum.adParamReturnValue Then
                strRet = sp.ParameterName & " = "
            Else
                lst.Add(sp.ParameterName & If(sp.Direction = ParameterDirection.Input, "", " OUTPUT"))
            End If
        Next
        If strProc IsNot Nothing Then
            cmd.CommandText = "EXEC " & strRet & strProc & " " & String.Join(", ", lst)
        Else
            Dim k As Integer = -1
            cmd.CommandText = Regex.Replace(CommandText, "'[^']*'|\?", Function(x As Match)
                                                                          If x.Value <> "?" Then Return x.Value
                                                                          k += 1
                                                                          Return "@P" & k
                                                                      End Function)
        End If
        Dim rs As New Recordset
        rs.Load(cmd, False)
        RecordsAffected = rs.RecordsAffected
        For i As Integer = 0 To Me.Parameters.Count - 1
            If cmd.Parameters(i).Direction <> ParameterDirection.Input Then Me.Parameters(i).Value = cmd.Parameters(i).Value
        Next
        Return rs
    End Function
End Class

Public Class Parameters
    Private ReadOnly m_lst As New List(Of Parameter)

    Public Sub Append(ByVal Object_ As Object)
        m_lst.Add(CType(Object_, Parameter))
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_lst.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Object) As Parameter
        Get
            If TypeOf Index Is String Then
                Dim p As Parameter = m_lst.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If p Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal. (" & CStr(Index) & ")")
                Return p
            End If
            Return m_lst(CInt(Index))
        End Get
    End Property
End Class

Public Class Parameter
    ''' <summary>
    ''' From outside this assembly, Name, Type, Direction and Size can be set only through
    ''' CreateParameter, whereas ADO's Parameter exposes them as read/write properties.
    ''' </summary>
    Friend Name As String = ""
    Friend Type As DataTypeEnum
    Friend Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput
    Friend Size As Integer
    Public Property Value As Object

    Private Shared ReadOnly s_Types As String = " 2:SmallInt 3:Int 4:Real 5:Float 6:Money 7:DateTime 8:NVarChar 11:Bit 14:Decimal 16:TinyInt 17:TinyInt 20:BigInt 72:UniqueIdentifier 128:Binary 129:Char 130:NChar 131:Decimal 133:DateTime 134:DateTime 135:DateTime 200:VarChar 201:Text 202:NVarChar 203:NText 204:VarBinary 205:Image "

    Friend Function ToSql(ByVal strName As String) As SqlParameter
        Dim sp As New SqlParameter(strName, If(Value, DBNull.Value))
        Dim k As Integer = s_Types.IndexOf(" " & CInt(Type) & ":")
        If k >= 0 Then sp.SqlDbType = CType([Enum].Parse(GetType(SqlDbType), s_Types.Substring(k).Split(":"c, " "c)(2)), SqlDbType)
        If Size > 0 Then sp.Size = Size
        Select Case Direction
            Case ParameterDirectionEnum.adParamOutput : sp.Direction = ParameterDirection.Output
            Case ParameterDirectionEnum.adParamInputOutput : sp.Direction = ParameterDirection.InputOutput
            Case ParameterDirectionEnum.adParamReturnValue : sp.Direction = ParameterDirection.Output
        End Select
        Return sp
    End Function
End Class
