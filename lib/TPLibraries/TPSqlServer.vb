Imports MySqlConnector

Namespace TPSqlServer

    ''' <summary>
    ''' The one place that runs SQL. The database is MariaDB; the connection stays open for the
    ''' object's life, so a transaction can span several calls.
    ''' </summary>
    Public Class MSSqlServer
        Implements IDisposable

        Public Structure DBParameters
            Public DBServer As String
            Public DBName As String
            Public DBUserName As String
            Public DBUserPwd As String
        End Structure

        Private ReadOnly _ConnString As String
        Private _Conn As MySqlConnection
        ''' <summary>
        ''' Nothing outside a transaction; Command hands it to each new command, so every statement
        ''' run between BeginTransaction and CommitTransaction or RollbackTransaction joins that
        ''' transaction.
        ''' </summary>
        Private _Tran As MySqlTransaction

        ''' <summary>
        ''' Leaves _ConnString unset; GetConnString can still be called on an instance made this
        ''' way.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal DBParams As DBParameters)
            _ConnString = GetConnString(DBParams)
        End Sub

        Public Function GetConnString(ByVal DBParams As DBParameters) As String
            Dim csb As New MySqlConnectionStringBuilder
            csb.Server = DBParams.DBServer
            csb.Database = DBParams.DBName
            csb.UserID = DBParams.DBUserName
            csb.Password = DBParams.DBUserPwd
            Return csb.ConnectionString
        End Function

        ''' <summary>
        ''' Values are bound in order to @p0, @p1, …; Nothing becomes NULL. SQL Server's
        ''' VARCHAR(MAX), which the pages' filters use in CAST, becomes MariaDB's CHAR.
        ''' </summary>
        Private Function Command(ByVal Sql As String, ByVal Values() As Object) As MySqlCommand
            ' The connection opens on the first command and is reused by every later call until
            ' Dispose, which is what lets one transaction span several calls.
            If _Conn Is Nothing Then
                _Conn = New MySqlConnection(_ConnString)
                _Conn.Open()
            End If
            ' The replace is plain text over the whole statement; for example CAST(Descr AS
            ' VARCHAR(MAX)) reaches MariaDB as CAST(Descr AS CHAR).
            Dim cmd As New MySqlCommand(Sql.Replace("VARCHAR(MAX)", "CHAR"), _Conn, _Tran)
            ' Names follow array position: Values {"abc", Nothing} binds @p0 = "abc" and @p1 =
            ' NULL, so the SQL must number its placeholders the same way.
            For i As Integer = 0 To Values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(Values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Function GetDataTable(ByVal Sql As String, ParamArray Values() As Object) As DataTable
            Dim dt As New DataTable
            Using cmd As MySqlCommand = Command(Sql, Values)
                ' Load reads the reader to the end, and the Using closes it before the shared
                ' connection is given the next command.
                Using rd As MySqlDataReader = cmd.ExecuteReader()
                    dt.Load(rd)
                End Using
            End Using
            Return dt
        End Function

        Public Function ExecuteScalar(ByVal Sql As String, ParamArray Values() As Object) As Object
            Using cmd As MySqlCommand = Command(Sql, Values)
                ' Gives Nothing when the query returns no row, which Utenti.GetItemID turns into
                ' -1; a NULL in the first column comes back as DBNull instead.
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>Runs a statement; returns the rows it touched.</summary>
        Public Function ExecuteNonQuery(ByVal Sql As String, ParamArray Values() As Object) As Integer
            Using cmd As MySqlCommand = Command(Sql, Values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>Runs an INSERT; returns the new row's AUTO_INCREMENT ID.</summary>
        Public Function ExecuteInsert(ByVal Sql As String, ParamArray Values() As Object) As Integer
            Using cmd As MySqlCommand = Command(Sql, Values)
                cmd.ExecuteNonQuery()
                ' LastInsertedId is a Long; CInt throws OverflowException once an ID passes
                ' Integer.MaxValue.
                Return CInt(cmd.LastInsertedId)
            End Using
        End Function

        Public Sub BeginTransaction()
            ' Runs a throwaway command only so Command opens the connection, because _Conn is
            ' still Nothing if no statement has run yet.
            Command("SELECT 1", {}).Dispose()
            _Tran = _Conn.BeginTransaction()
        End Sub

        Public Sub CommitTransaction()
            ' Needs a prior BeginTransaction; clearing _Tran afterwards lets later commands run
            ' outside any transaction.
            _Tran.Commit()
            _Tran = Nothing
        End Sub

        Public Sub RollbackTransaction()
            ' Does nothing when no transaction is open, so Dispose can call it every time.
            If _Tran IsNot Nothing Then _Tran.Rollback()
            _Tran = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' A transaction still open at Dispose is rolled back, not committed, before the
            ' connection is closed.
            RollbackTransaction()
            If _Conn IsNot Nothing Then _Conn.Dispose()
            _Conn = Nothing
        End Sub
    End Class

End Namespace
