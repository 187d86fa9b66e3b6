Imports System.IO
Imports System.Text.RegularExpressions
Imports TPPosConfigurazioni

Public Class BaseLibrariesTests
    <Fact>
    Public Sub LocStrings_EveryCodeOfThePages_InBothLanguages()
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Climbs from the folder of the test binaries to the first parent that holds a src folder,
        ' so the test reads the page sources of the checkout it runs from.
        Do Until Directory.Exists(Path.Combine(dir.FullName, "src"))
            dir = dir.Parent
        Loop
        ' Collects the distinct numeric literals passed as first argument to GetLocString,
        ' GetLocStringWidth or GetText in the .vb files directly under src; codes computed at run
        ' time are not found this way.
        Dim codes = Directory.GetFiles(Path.Combine(dir.FullName, "src"), "*.vb").
            SelectMany(Function(f) Regex.Matches(File.ReadAllText(f), "(?:GetLocString|GetLocStringWidth|GetText)\(\s*(\d+)").Cast(Of Match)()).
            Select(Function(m) CInt(m.Groups(1).Value)).Distinct().ToList()

        Dim it As New TPBase.LocStrings(DBParams, TPBase.Enumerati.CodLingua.Italiano)
        Dim en As New TPBase.LocStrings(DBParams, TPBase.Enumerati.CodLingua.Inglese)
        For Each c As Integer In codes
            Assert.NotEqual(String.Empty, it.GetText(c, Nothing))
            Assert.NotEqual(String.Empty, en.GetText(c, Nothing))
            ' Besides a non-empty text in Italian and English, each code needs a width of at least
            ' 200 in both languages.
            Assert.True(it.GetTextWidth(c) >= 200 AndAlso en.GetTextWidth(c) >= 200)
        Next

        ' The second argument stands in for the line break: English asked with "<br />" gets it,
        ' while Italian asked with Nothing keeps a line feed.
        Assert.Equal("Card {0} is already linked<br />to member {1} {2}.", en.GetText(20000029, "<br />"))
        Assert.Equal("La tessera {0} è già associata" & vbLf & "al cliente {1} {2}.", it.GetText(20000029, Nothing))
    End Sub

    <Fact>
    Public Sub Configurazioni_PassPhraseAndSwitches()
        Dim conf As New Configurazioni(DBParams)
        ' Both the web setting and loyalty setting 1 must hold the pass phrase that the card tests
        ' encrypt member ids with; FidelityCliente switch 2 must read False even with True as
        ' default, switch 99 must give the default True.
        Assert.Equal("NvCronoFid2026", conf.GetConfValBinary(Configurazioni.TipoConf.Web, Configurazioni.Web.Coding_ID))
        Assert.Equal("NvCronoFid2026", conf.GetConfValBinary(Configurazioni.TipoConf.LoyaltyConf, 1))
        Assert.False(conf.GetConfValBoolean(Configurazioni.TipoConf.FidelityCliente, 2, True))
        Assert.True(conf.GetConfValBoolean(Configurazioni.TipoConf.FidelityCliente, 99, True))
    End Sub

    <Fact>
    Public Sub InfoComuni_FiltersTheCodeListInMemory()
        Dim it As DataTable = New TPBase.InfoComuni(DBParams, TPBase.Enumerati.CodLingua.Italiano).OnMemoryItemList("CodTipo = 22", Nothing)
        Dim en As DataTable = New TPBase.InfoComuni(DBParams, TPBase.Enumerati.CodLingua.Inglese).OnMemoryItemList("CodTipo = 22", "Codice DESC")
        ' Code list 22 comes back as 0 to 4 in Italian with no sort given; sorted by Codice DESC
        ' in English, row 0 is code 4.
        Assert.Equal({0, 1, 2, 3, 4}, it.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Codice"))))
        Assert.Equal("Attiva", it.Rows(1)("Descrizione"))
        Assert.Equal("Cancelled", en.Rows(0)("Descrizione"))
    End Sub

    <Fact>
    Public Sub Base36Encode_UsesDigitsThenLetters()
        Assert.Equal("0", TPCommon.Stringhe.Base36Encode(0))
        ' 35 * 36 + 10 = 1270 gives the digit for 35, Z, then the one for 10, A.
        Assert.Equal("ZA", TPCommon.Stringhe.Base36Encode(35 * 36 + 10))
    End Sub
End Class
