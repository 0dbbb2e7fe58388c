' Stand-in for System.Data.OleDb (Mono's throws NotImplementedException): the members 001's pages and 033's grids call, handing on to System.Data.SqlClient; compiled into the calling project, where source types take the place of System.Data's.
Imports System.Data.SqlClient

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable
        Friend Db As SqlConnection

        Public Sub New(ByVal ConnectionString As String)
            ' OLE DB keys that SqlClient does not know (Provider, ...) are dropped.
            Dim b As New Common.DbConnectionStringBuilder()
            Dim n As New SqlConnectionStringBuilder()
            b.ConnectionString = ConnectionString
            For Each k As String In b.Keys
                If n.ContainsKey(k) Then n(k) = b(k)
            Next
            Db = New SqlConnection(n.ConnectionString)
        End Sub

        Public Sub Open()
            Db.Open()
        End Sub

        Public Sub Close()
            Db.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Db.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable
        Private ReadOnly m_oCmd As New SqlCommand()

        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Me.CommandText = CommandText
            Me.Connection = Connection
        End Sub

        Public Property CommandType As CommandType
            Get
                Return m_oCmd.CommandType
            End Get
            Set(value As CommandType)
                m_oCmd.CommandType = value
            End Set
        End Property

        ''' <summary>
        ''' System.Data.OleDb exposes an OleDbParameterCollection here; this returns the SqlClient
        ''' collection instead, so callers add SqlParameter objects, which SqlCmd renames in order.
        ''' </summary>
        Public ReadOnly Property Parameters As SqlParameterCollection
            Get
                Return m_oCmd.Parameters
            End Get
        End Property

        ''' <summary>The SqlClient command to run: OLE DB's positional ? markers (outside quotes) become @p0, @p1 ... for the parameters in order.</summary>
        Friend Function SqlCmd() As SqlCommand
            Dim sb As New Text.StringBuilder()
            Dim bQuote As Boolean
            Dim lParam As Integer
            For Each ch As Char In CommandText
                If ch = "'"c Then bQuote = Not bQuote
                If ch = "?"c AndAlso Not bQuote AndAlso lParam < Parameters.Count Then
                    ' OLE DB binds by position and ignores the names.
                    Parameters(lParam).ParameterName = "@p" & lParam
                    sb.Append("@p" & lParam)
                    lParam += 1
                Else
                    sb.Append(ch)
                End If
            Next
            m_oCmd.CommandText = sb.ToString()
            m_oCmd.Connection = Connection.Db
            Return m_oCmd
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(SqlCmd().ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return SqlCmd().ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_oCmd.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Unlike the library's OleDbDataReader, this reader implements no IDisposable, so it cannot
    ''' sit in a Using block and must be closed with Close.
    ''' </summary>
    Public Class OleDbDataReader
        Private ReadOnly m_oReader As SqlDataReader

        Friend Sub New(ByVal oReader As SqlDataReader)
            m_oReader = oReader
        End Sub

        Public Function Read() As Boolean
            Return m_oReader.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return m_oReader(i)
            End Get
        End Property

        Public Function GetValue(ByVal i As Integer) As Object
            Return m_oReader.GetValue(i)
        End Function

        Public Sub Close()
            m_oReader.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Return New SqlDataAdapter(SelectCommand.SqlCmd()).Fill(dataTable)
        End Function

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Return New SqlDataAdapter(SelectCommand.SqlCmd()).Fill(dataSet)
        End Function

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return New SqlDataAdapter(SelectCommand.SqlCmd()).Fill(dataSet, srcTable)
        End Function
    End Class

End Namespace
