' Stand-in for FastReport's report dictionary (commercial engine, not served): the connections read from the .frx.
Imports System.Xml.Linq

Namespace Data

    Public Class Dictionary
        Public ReadOnly Property Connections As New List(Of DataConnectionBase)
    End Class

    Public Class DataConnectionBase
        Public Property ConnectionString As String
        Friend Table As XElement
    End Class

End Namespace
