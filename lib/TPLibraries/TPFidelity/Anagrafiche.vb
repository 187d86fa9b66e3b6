Namespace TPFidelity

    Friend Module Comune
        ''' <summary>The date that stands for "no date".</summary>
        Friend ReadOnly NoDate As New Date(1900, 1, 1)
    End Module

    Public Class CategorieTessFid
        Inherits TPAnag.AnagBase
        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            MyBase.New(DBParams, "CategoriaTessFid", "IDCategoriaTessFid")
        End Sub
    End Class

    Public Class CircuitiTessFid
        Inherits TPAnag.AnagBase
        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            MyBase.New(DBParams, "CircuitoTessFid", "IDCircuitoTessFid")
        End Sub
    End Class

    ''' <summary>Point collections (FullDescr = Codice - Descrizione).</summary>
    Public Class RaccolteFid
        Inherits TPAnag.AnagBase
        Public Class Fields
            Public Const DataInizio As String = "DataInizio"
        End Class
        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            MyBase.New(DBParams, "RaccoltaFid", "IDRaccoltaFid")
        End Sub
    End Class

    Public Class AccumulatoriFidelity
        Inherits TPAnag.AnagBase
        Public Class Fields
            Public Const IDRaccoltaFid As String = "IDRaccoltaFid"
            Public Const Descrizione As String = "Descrizione"
        End Class
        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            MyBase.New(DBParams, "AccumulatoreFidelity", "IDAccumulatoreFid")
        End Sub
    End Class

    ''' <summary>A card's balance on one accumulator (a row of AccumulatoreFidelity_Saldi).</summary>
    Public Structure AccumulatoreFidelity_Saldo
        Public IDSaldoAccumulatoreTessFid As Integer
        Public IDTessFid As Integer
        Public IDAccumulatoreFid As Integer
    End Structure

    ''' <summary>The cards' balances with their collection and accumulator descriptions and SaldoTotaleTessera.</summary>
    Public Class AccumulatoreFidelity_Saldi
        Inherits TPAnag.AnagBase
        Public Class Fields
            Public Const IDTessFid As String = "IDTessFid"
        End Class
        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            MyBase.New(DBParams, "viewAccumulatoreFidelity_Saldo", "IDSaldoAccumulatoreTessFid")
        End Sub
    End Class

    ''' <summary>A member's consents: the list has one row per consent type (FLConsenso NULL when not given yet).</summary>
    Public Class ClienteFidConsensi
        Inherits TPAnag.AnagBase

        Public Structure ClienteFidConsenso
            Public IDClienteFid As Integer
            Public IDConsensoFid As Integer
            Public Consenso As Boolean
            Public Data As Date
        End Structure

        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            MyBase.New(DBParams, "viewClienteFidConsenso", "IDConsensoFid")
        End Sub

        ''' <summary>The member's consent of that type; not given (Data 1/1/1900) when there is no row.</summary>
        Public Function GetItem(ByVal IDClienteFid As Integer, ByVal IDConsensoFid As Integer) As ClienteFidConsenso
            Dim c As New ClienteFidConsenso With {.IDClienteFid = IDClienteFid, .IDConsensoFid = IDConsensoFid, .Data = NoDate}
            For Each r As DataRow In Db.GetDataTable("SELECT FLConsenso, Data FROM ClienteFidConsenso WHERE IDClienteFid = @p0 AND IDConsensoFid = @p1", IDClienteFid, IDConsensoFid).Rows
                c.Consenso = CBool(r(0))
                If Not IsDBNull(r(1)) Then c.Data = CDate(r(1))
            Next
            Return c
        End Function

        ''' <summary>Stores the consent (inserts it or replaces the member's row of that type).</summary>
        Public Sub AddItem(ByVal Item As ClienteFidConsenso)
            Db.ExecuteNonQuery("INSERT INTO ClienteFidConsenso (IDClienteFid, IDConsensoFid, FLConsenso, Data) VALUES (@p0, @p1, @p2, @p3) " &
                               "ON DUPLICATE KEY UPDATE FLConsenso = VALUES(FLConsenso), Data = VALUES(Data)", Item.IDClienteFid, Item.IDConsensoFid, Item.Consenso, Item.Data)
        End Sub
    End Class

End Namespace
