' Stand-in for the ADODB COM library: ADO Connection, holding a System.Data.SqlClient connection.
Imports System.Data.SqlClient

Public Class Connection
    Friend Db As SqlConnection
    Friend Tran As SqlTransaction
    Private m_strConn As String = ""

    Public Property Provider As String = ""
    Public Property CommandTimeout As Integer = 30

    Public ReadOnly Property State As Integer
        Get
            Return If(Db IsNot Nothing AndAlso Db.State = ConnectionState.Open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
        End Get
    End Property

    ' OLE DB keys that SqlClient does not know (Provider, Data Provider, ...) are dropped.
    Friend Shared Function NetConnString(ByVal strConn As String, ByVal UserID As String, ByVal Password As String) As String
        Dim b As New Common.DbConnectionStringBuilder()
        Dim n As New SqlConnectionStringBuilder()
        b.ConnectionString = strConn
        For Each k As String In b.Keys
            If n.ContainsKey(k) Then n(k) = b(k)
        Next
        If UserID <> "" Then n.UserID = UserID
        If Password <> "" Then n.Password = Password
        Return n.ConnectionString
    End Function

    Public Sub Open(ByVal ConnectionString As String, Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
        ' Options is ignored, so Open always waits until the connection is made; ADO's
        ' adAsyncConnect would return at once.
        m_strConn = ConnectionString
        Dim b As New Common.DbConnectionStringBuilder()
        b.ConnectionString = m_strConn
        If b.ContainsKey("Provider") AndAlso Provider = "" Then Provider = CStr(b("Provider"))
        Db = New SqlConnection(NetConnString(m_strConn, UserID, Password))
        Db.Open()
    End Sub

    Public Sub Close()
        If Db IsNot Nothing Then Db.Close()
        Tran = Nothing
    End Sub

    Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
        Dim rs As New Recordset
        rs.Open(CommandText, Me, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly, Options)
        RecordsAffected = rs.RecordsAffected
        Return rs
    End Function

    Public Function BeginTrans() As Integer
        Tran = Db.BeginTransaction()
        Return 1
    End Function

    Public Sub CommitTrans()
        Tran.Commit()
        Tran = Nothing
    End Sub

    Public Sub RollbackTrans()
        Tran.Rollback()
        Tran = Nothing
    End Sub

    Friend Function NewCommand(ByVal strSQL As String) As SqlCommand
        Dim cmd As New SqlCommand(strSQL, Db, Tran)
        cmd.CommandTimeout = CommandTimeout
        Return cmd
    End Function
End Class
