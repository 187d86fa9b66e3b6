Namespace TPBase

    Public NotInheritable Class Enumerati
        Public Enum CodLingua
            Italiano = 1
            Inglese = 2
        End Enum
    End Class

    ''' <summary>The UI texts of one language, read once (the object lives in Session).</summary>
    <Serializable>
    Public Class LocStrings
        Private ReadOnly _Testi As New Dictionary(Of Integer, String)
        Private ReadOnly _Larghezze As New Dictionary(Of Integer, Short)

        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters, ByVal Lingua As Enumerati.CodLingua)
            Using db As New TPSqlServer.MSSqlServer(DBParams)
                For Each r As DataRow In db.GetDataTable("SELECT Codice, Testo, Larghezza FROM LocStrings WHERE CodLingua = @p0", CInt(Lingua)).Rows
                    _Testi(CInt(r("Codice"))) = r("Testo").ToString()
                    _Larghezze(CInt(r("Codice"))) = CShort(r("Larghezza"))
                Next
            End Using
        End Sub

        ''' <summary>The text of Codice (empty when missing); its line breaks become LineBreak when given.</summary>
        Public Function GetText(ByVal Codice As Integer, ByVal LineBreak As String) As String
            Dim s As String = Nothing
            If Not _Testi.TryGetValue(Codice, s) Then Return String.Empty
            If LineBreak IsNot Nothing Then s = s.Replace(vbCrLf, vbLf).Replace(vbLf, LineBreak)
            Return s
        End Function

        ''' <summary>The width in pixels of the window that shows the text.</summary>
        Public Function GetTextWidth(ByVal Codice As Integer) As Short
            Dim w As Short = 0
            _Larghezze.TryGetValue(Codice, w)
            Return w
        End Function
    End Class

    ''' <summary>The shared code lists (CodTipo, Codice, Descrizione) of one language, read once.</summary>
    <Serializable>
    Public Class InfoComuni
        Private ReadOnly _Items As DataTable

        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters, ByVal Lingua As Enumerati.CodLingua)
            Using db As New TPSqlServer.MSSqlServer(DBParams)
                _Items = db.GetDataTable("SELECT CodTipo, Codice, Descrizione FROM InfoComuni WHERE CodLingua = @p0 ORDER BY CodTipo, Codice", CInt(Lingua))
            End Using
        End Sub

        ''' <summary>The rows matching Filter (DataTable.Select syntax), in Sort order.</summary>
        Public Function OnMemoryItemList(ByVal Filter As String, ByVal Sort As String) As DataTable
            Return New DataView(_Items, Filter, Sort, DataViewRowState.CurrentRows).ToTable()
        End Function
    End Class

End Namespace
