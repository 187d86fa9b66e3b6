Namespace TPAnag

    ''' <summary>
    ''' Base of every table class: lists read TableName (a table or a view) with the callers'
    ''' WHERE fragments and sort expressions as they are.
    ''' </summary>
    Public MustInherit Class AnagBase
        Implements IDisposable

        Protected ReadOnly Db As TPSqlServer.MSSqlServer
        Protected ReadOnly TableName As String
        Protected ReadOnly IDField As String

        Protected Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters, ByVal TableName As String, ByVal IDField As String)
            Db = New TPSqlServer.MSSqlServer(DBParams)
            Me.TableName = TableName
            Me.IDField = IDField
        End Sub

        Protected Shared Function Where(ByVal Filter As String) As String
            Return If(String.IsNullOrWhiteSpace(Filter), String.Empty, " WHERE " & Filter)
        End Function

        ''' <summary>SELECT Fields (all when Nothing) FROM TableName WHERE Filter ORDER BY Sort.</summary>
        Public Overridable Function ItemList(ByVal Fields() As String, ByVal Filter As String, ByVal Sort As String) As DataTable
            Dim sql As String = "SELECT " & If(Fields Is Nothing OrElse Fields.Length = 0, "*", String.Join(",", Fields)) & " FROM " & TableName & Where(Filter)
            If Not String.IsNullOrWhiteSpace(Sort) Then sql &= " ORDER BY " & Sort
            Return Db.GetDataTable(sql)
        End Function

        Public Overridable Function Count(ByVal Filter As String) As Integer
            Return CInt(Db.ExecuteScalar("SELECT COUNT(*) FROM " & TableName & Where(Filter)))
        End Function

        ''' <summary>The IDs of one 1-based page of Size rows, in Sort order (ID order when none).</summary>
        Protected Function PageIDs(ByVal Page As Integer, ByVal Size As Integer, ByVal Filter As String, ByVal Sort As String) As Collection(Of Integer)
            Dim sql As String = "SELECT " & IDField & " FROM " & TableName & Where(Filter) &
                " ORDER BY " & If(String.IsNullOrWhiteSpace(Sort), IDField, Sort) & " LIMIT @p0 OFFSET @p1"
            Return IDs(Db.GetDataTable(sql, Size, (Math.Max(Page, 1) - 1) * Size))
        End Function

        ''' <summary>The first column of the rows, as IDs.</summary>
        Protected Shared Function IDs(ByVal dt As DataTable) As Collection(Of Integer)
            Return New Collection(Of Integer)(dt.AsEnumerable().Select(Function(r) CInt(r(0))).ToList())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Db.Dispose()
        End Sub
    End Class

End Namespace
