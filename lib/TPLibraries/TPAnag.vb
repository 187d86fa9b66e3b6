Namespace TPAnag

    ''' <summary>
    ''' Table class for shops: it inherits the list, count and paging queries of AnagBase.
    ''' </summary>
    Public Class PuntiVendita
        Inherits AnagBase

        ''' <summary>Column names of PuntiVendita.</summary>
        Public Class Fields
            Public Const IDPV As String = "IDPV"
            Public Const Descrizione As String = "Descrizione"
        End Class

        ''' <summary>
        ''' Binds the base queries to the PuntiVendita table, with IDPV as the column that paging
        ''' selects, and sorts by when no sort is given.
        ''' </summary>
        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            MyBase.New(DBParams, "PuntiVendita", "IDPV")
        End Sub
    End Class

End Namespace
