' The tests share one database and one site: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The connection of the started site's settings (Web.config leaves the defaults).</summary>
Friend Module TestSetup
    Friend ReadOnly Property DBParams As TPSqlServer.MSSqlServer.DBParameters
        Get
            Dim p As TPSqlServer.MSSqlServer.DBParameters
            p.DBServer = "LocalHost"
            p.DBName = "DB__TPPos"
            p.DBUserName = "sa"
            p.DBUserPwd = "<DB_USER_PWD>"
            Return p
        End Get
    End Property

    ''' <summary>The UI text of Code in that language, with the line breaks the pages give it.</summary>
    Friend Function LocText(ByVal Code As Integer, ByVal Lingua As TPBase.Enumerati.CodLingua) As String
        Return New TPBase.LocStrings(DBParams, Lingua).GetText(Code, "<br />")
    End Function
End Module
