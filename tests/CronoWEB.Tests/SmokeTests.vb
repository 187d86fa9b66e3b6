Public Class SmokeTests
    <Fact>
    Public Sub Connects()
        Using db As New TPSqlServer.MSSqlServer(DBParams)
            Assert.Equal(1, CInt(db.ExecuteScalar("SELECT COUNT(*) FROM Dummy WHERE 1 = @p0 OR ID IS NULL", 1)) + 1)
        End Using
    End Sub
End Class
