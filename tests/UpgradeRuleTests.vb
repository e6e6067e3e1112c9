Imports System.IO
Imports Xunit

''' <summary>The rules the upgrade and the move rest on.</summary>
Public Class UpgradeRuleTests
    Inherits Runner

    Private Function RowCounts(db As String) As String
        ' Lists every table except sqlite_sequence, one name a line.
        Dim names As String() = Sql(db, "SELECT name FROM sqlite_master WHERE type = 'table' AND name <> 'sqlite_sequence' ORDER BY name").Split(vbLf)
        ' Builds a single UNION ALL query so the sqlite3 CLI returns one "name|count" line for
        ' each table, a fingerprint that any lost or duplicated row changes.
        Return Sql(db, String.Join(" UNION ALL ", names.Select(Function(n) $"SELECT '{n}', count(*) FROM [{n}]")))
    End Function

    <Fact>
    Public Sub SecondUpdateKeepsEveryRow()
        Dim db As String = MakeDb(Temp & "/Baza.db")
        ' The first update brings the fixture to the current schema; the second must then add or
        ' remove no row.
        Assert.Equal(0, Run("UPDATE*¸" & db))
        Dim before As String = RowCounts(db)

        Assert.Equal(0, Run("UPDATE*¸" & db))

        Assert.Equal(before, RowCounts(db))
    End Sub

    <Fact>
    Public Sub NegativeAdvanceBaseBecomesTotalLessPositiveBases()
        Dim db As String = MakeDb(Temp & "/Baza.db")
        Assert.Equal(0, Run("UPDATE*¸" & db))
        ' The advance invoice's Ukupno is 1000, and its tax rows have the bases 500, 300 and -50.
        Sql(db, "INSERT INTO AvansRacun (ID, IDPonuda, Datum, Broj, Ukupno, Porez, Sveukupno, IDNacPlac) VALUES (1, 0, '2026-01-01', 1, 1000, 200, 1200, 0);" &
                "INSERT INTO AvansRacunPorezi (IDAvans, IDPorez, Stopa, Osnovica, Iznos) VALUES (1, 1, 25, 500, 125), (1, 1, 25, 300, 75), (1, 2, 0, -50, 0);")

        Assert.Equal(0, Run("UPDATE*¸" & db))

        ' The negative base becomes 1000 - (500 + 300) = 200, while the positive bases stay as
        ' they were.
        Assert.Equal("500" & vbLf & "300" & vbLf & "200", Sql(db, "SELECT Osnovica FROM AvansRacunPorezi ORDER BY ID"))
    End Sub

    <Fact>
    Public Sub PaidInvoicesWithoutAPaymentDateArePaidOnTheirOwnDate()
        Dim db As String = MakeDb(Temp & "/Baza.db")
        Sql(db, "INSERT INTO UFakture (ID, Datum, Sveukupno, Placeno, PlacenoDatum, storno) VALUES (1, '2026-01-10', 100, 1, NULL, 0), (2, '2026-01-11', 50, 1, '2026-02-01', 0);" &
                "INSERT INTO Fakture (ID, Datum, Sveukupno, Placeno, PlacenoDatum, storno) VALUES (1, '2026-03-01', 70, 1, NULL, 0);")

        Assert.Equal(0, Run("UPDATE*¸" & db))

        ' An incoming invoice marked paid but with no payment date gets a payment on its own date
        ' (2026-01-10) for its full Sveukupno of 100, and invoice 2 keeps its date of 2026-02-01.
        Assert.Equal("1|2026-01-10|100" & vbLf & "2|2026-02-01|50", Sql(db, "SELECT IDUFakture, Datum, Iznos FROM UFakturePlacanje ORDER BY ID"))
        Assert.Equal("1|2026-03-01|70", Sql(db, "SELECT IDFakture, Datum, Iznos FROM FakturePlacanje"))
    End Sub

    <Fact>
    Public Sub RetailDeliveryNormativeRowsCountAsRetailDeliveryNotes()
        Dim db As String = MakeDb(Temp & "/Baza.db")
        Assert.Equal(0, Run("UPDATE*¸" & db))
        Sql(db, "INSERT INTO DostavniceMalo (ID, storno, Datum, Broj, Partner) VALUES (1, 0, '2026-01-05', 7, 1);" &
                "INSERT INTO DostavnicaMaloArtikli (ID, IDDostavnica, artikal, IDArtikal, Kolicina) VALUES (1, 1, 1, 1, 3);" &
                "INSERT INTO DostavnicaMaloNormativ (IDDostavnicaArtikli, IDDostavnica, IDArtikal, Kolicina, Artikal, rbr) VALUES (1, 1, 2, 2, 1, 1);")

        ' The article line with Kolicina 3 goes out as -3, and its normative row with Kolicina 2
        ' scales by the line, 3 × 2 = 6, going out as -6; both are logged as document kind 4.
        Assert.Equal("1|-3|4" & vbLf & "2|-6|4", Sql(db, "SELECT IDArtikal, Kolicina, VrstaDokumenta FROM ArtikalDnevnikNovi ORDER BY IDArtikal"))
    End Sub

    <Fact>
    Public Sub CancelledDocumentsGetTheirBackLink()
        Dim db As String = MakeDb(Temp & "/Baza.db")
        Assert.Equal(0, Run("UPDATE*¸" & db))
        Sql(db, "INSERT INTO Fakture (ID, storno, StornoREF) VALUES (10, 1, NULL), (15, 0, 10), (20, 1, NULL);" &
                "INSERT INTO FaktureMalo (ID, storno, StornoREF) VALUES (10, 1, NULL), (15, 0, 10);" &
                "INSERT INTO AvansRacun (ID, IDPonuda, Datum, Broj, Ukupno, Porez, Sveukupno, IDNacPlac, Storno, StornoREF) VALUES (10, 0, '2026-01-01', 1, 1, 0, 1, 0, 1, NULL), (15, 0, '2026-01-02', 2, -1, 0, -1, 0, 0, 10);")

        Assert.Equal(0, Run("UPDATE*¸" & db))

        ' Invoice 15 points to 10, so 10 gets 15 as its back link, while 20 has no invoice
        ' pointing to it and keeps NULL.
        Assert.Equal("10|15" & vbLf & "15|10" & vbLf & "20|", Sql(db, "SELECT ID, StornoREF FROM Fakture ORDER BY ID"))
        Assert.Equal("15", Sql(db, "SELECT StornoREF FROM FaktureMalo WHERE ID = 10"))
        Assert.Equal("15", Sql(db, "SELECT StornoREF FROM AvansRacun WHERE ID = 10"))
    End Sub

    <Fact>
    Public Sub LinesAreRelinkedToArticlesBySifra()
        Dim db As String = MakeDb(Temp & "/Baza.db")
        Sql(db, "INSERT INTO FakturaArtikli (ID, artikal, Sifra, IDArtikal) VALUES (1, 1, ' a2 ', 99), (2, 1, 'X9', 1), (3, 0, 'A1', 7);")

        Assert.Equal(0, Run("UPDATE*¸" & db))

        Assert.Equal("1|2" & vbLf & "2|" & vbLf & "3|7", Sql(db, "SELECT ID, IDArtikal FROM FakturaArtikli ORDER BY ID"))
    End Sub

    <Fact>
    Public Sub AFailingChangeScriptIsShownAndStaysForTheNextStart()
        MakeDb(Base & "/Baza.db")
        File.WriteAllText(Base & "/Promijene.txt", "INSERT INTO Nema VALUES (1);")

        ' A script that fails shows exactly one message box, and the file is left in place for the
        ' next start.
        Assert.Equal(1, Run("UPDATE*0"))

        Assert.True(File.Exists(Base & "/Promijene.txt"))
        ' The failure of the change script does not stop the upgrade of the database itself.
        Assert.Equal("0|Osnovno", Sql(Base & "/Baza.db", "SELECT ID, Naziv FROM Skladista"))
    End Sub

    <Fact>
    Public Sub AnErrorInTheMainPassShowsItAndLeavesTheLanguagesAlone()
        Directory.CreateDirectory(Base)
        ' A database without the expected tables makes the main pass fail.
        Sql(Base & "/Baza.db", "CREATE TABLE Stara (ID INTEGER);")
        MakeDb(Base & "/Jezici.sqlite", "Jezici.sql")

        Assert.Equal(1, Run("UPDATE*0"))

        ' After the main pass fails, the language database is not upgraded, so the GID column is
        ' still missing.
        Assert.Equal("", Sql(Base & "/Jezici.sqlite", "SELECT name FROM pragma_table_info('Jezici') WHERE name = 'GID'"))
    End Sub

    <Fact>
    Public Sub MoveWithUacTakesTheVirtualStoreCopyFirst()
        Dim old As String = Temp & "/old"
        ' The UAC copy lives under LocalApplicationData, which the runner points to Temp/local.
        Dim store As String = Temp & "/local/VirtualStore/Program Files/Fakturiranje"
        MakeDb(old & "/Baza.db")
        Directory.CreateDirectory(store)
        File.WriteAllText(old & "/config.xml", "old")
        File.WriteAllText(store & "/config.xml", "virtual")
        File.WriteAllText(old & "/Logo.png", "old logo")
        MakeDb(store & "/4/Baza.db")
        ' Setting EnableLUA to "1" turns on the UAC path of the move.
        SetRegistry("SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\System", "EnableLUA", "1")

        Assert.Equal(0, Run("MOVE*" & old & "¸" & Base.Replace(" ", "<SPACE>")))

        ' A file present in both places is taken from the virtual store, and a file present only
        ' in the old folder comes from there.
        Assert.Equal("virtual", File.ReadAllText(Base & "/config.xml"))
        Assert.Equal("old logo", File.ReadAllText(Base & "/Logo.png"))
        ' A firm folder that exists only in the virtual store is moved and upgraded as well.
        Assert.Equal("0|Osnovno", Sql(Base & "/4/Baza.db", "SELECT ID, Naziv FROM Skladista"))
    End Sub

End Class
