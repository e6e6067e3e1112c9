Imports System.IO
Imports Xunit

''' <summary>One test a job, as the invoicing program starts it.</summary>
Public Class JobTests
    Inherits Runner

    ''' <summary>
    ''' Registry key that holds the update flag; the tests write "0" under it before a run and
    ''' expect "1" after a successful update or move.
    ''' </summary>
    Private Const UpdateKey As String = "SOFTWARE\Drabera\Fakturiranje\UpdateBaze"

    <Fact>
    Public Sub UpdateUpgradesEachFirmAndTheLanguages()
        ' Two firm databases, one in the base folder and one in folder 2, plus the language
        ' database from its own fixture; the change script is placed only in the base folder.
        MakeDb(Base & "/Baza.db")
        MakeDb(Base & "/2/Baza.db")
        MakeDb(Base & "/Jezici.sqlite", "Jezici.sql")
        File.WriteAllText(Base & "/Promijene.txt", "INSERT INTO Mjere (Naziv) VALUES ('kom');")
        SetRegistry(UpdateKey, "UpdateBaze", "0")

        ' "0|2" names firms 0 and 2, and a clean run is expected to show no message box.
        Assert.Equal(0, Run("UPDATE*0|2"))

        For Each db As String In {Base & "/Baza.db", Base & "/2/Baza.db"}
            ' Both firms must end with the same four rows, so the upgrade runs once for each firm
            ' listed in the argument.
            Assert.Equal("PDV 25%|0" & vbLf & "Nabava|-3" & vbLf & "Osnovni fond (zarada)|-2" & vbLf & "Nepotpuna plaćanja|-1",
                         Sql(db, "SELECT Naziv, Uvjetan FROM Fondovi ORDER BY ID"))
            Assert.Equal("1|-2" & vbLf & "2|-2", Sql(db, "SELECT Artikli.ID, Uvjetan FROM Artikli JOIN Fondovi ON Fondovi.ID = IDFond ORDER BY Artikli.ID"))
            Assert.Equal("0|Osnovno", Sql(db, "SELECT ID, Naziv FROM Skladista"))
            Assert.Equal("Kupac d.o.o.", Sql(db, "SELECT Naziv FROM Partneri"))
        Next
        ' The change script lands only in the base folder's database, so firm 2 has no row and the
        ' script is deleted once it has been applied.
        Assert.Equal("kom", Sql(Base & "/Baza.db", "SELECT Naziv FROM Mjere"))
        Assert.Equal("", Sql(Base & "/2/Baza.db", "SELECT Naziv FROM Mjere"))
        Assert.False(File.Exists(Base & "/Promijene.txt"))

        Dim jezici As String = Base & "/Jezici.sqlite"
        ' The language database gains the GID and Veznik columns, the number-word tables and the
        ' words of the second language.
        Assert.Equal("Hrvatski|17|i" & vbLf & "English|-1|and", Sql(jezici, "SELECT Naziv, GID, Veznik FROM Jezici ORDER BY ID"))
        Assert.Equal("72", Sql(jezici, "SELECT count(*) FROM IznosiBroj"))
        Assert.Equal("tisuća" & vbLf & "thousand", Sql(jezici, "SELECT Tisuca FROM IznosiGrupe ORDER BY IDJezik"))
        Assert.Equal("[RAČUN br. ]", Sql(jezici, "SELECT '[' || Vrijednost || ']' FROM Rijeci WHERE Sta = 'BrojRacuna' AND IDJezik = 1"))
        Assert.Equal("0", Sql(jezici, "SELECT count(*) FROM Sucelje"))
        For Each folder As String In {"TEMP", "Slike", "Backup"}
            Assert.True(Directory.Exists(Base & "/" & folder), folder)
        Next
        ' The flag moves from "0" to "1" only after the whole job ends.
        Assert.Equal("1", GetRegistry(UpdateKey, "UpdateBaze"))
    End Sub

    <Fact>
    Public Sub NoArgumentsUpgradesTheBaseDatabase()
        MakeDb(Base & "/Baza.db")

        ' A run with no argument still upgrades the base folder's database.
        Assert.Equal(0, Run())

        Assert.Equal("0|Osnovno", Sql(Base & "/Baza.db", "SELECT ID, Naziv FROM Skladista"))
    End Sub

    <Fact>
    Public Sub UpdateOfOneFileLeavesTheRestAlone()
        Dim db As String = MakeDb(Temp & "/firma/Baza.db")
        MakeDb(Base & "/Baza.db")
        MakeDb(Base & "/Jezici.sqlite", "Jezici.sql")
        ' The table count of the base database serves as a fingerprint for checking that it stays
        ' untouched.
        Dim baseTables As String = Tables(Base & "/Baza.db")

        ' A path after "UPDATE*¸" upgrades just that file, while the base database and the
        ' language database keep their old schema.
        Assert.Equal(0, Run("UPDATE*¸" & db))

        Assert.Equal("0|Osnovno", Sql(db, "SELECT ID, Naziv FROM Skladista"))
        Assert.Equal(baseTables, Tables(Base & "/Baza.db"))
        Assert.Equal("", Sql(Base & "/Jezici.sqlite", "SELECT name FROM pragma_table_info('Jezici') WHERE name = 'GID'"))

        Dim before As String = Tables(db)
        ' With nothing after the separator, the table counts of both databases stay as they were.
        Assert.Equal(0, Run("UPDATE*¸"))
        Assert.Equal(before, Tables(db))
        Assert.Equal(baseTables, Tables(Base & "/Baza.db"))
    End Sub

    <Fact>
    Public Sub MoveCopiesTheDataFolderAndUpgradesIt()
        Dim old As String = Temp & "/old"
        MakeDb(old & "/Baza.db")
        MakeDb(old & "/Data/Baza.db")
        MakeDb(old & "/3/Baza.db")
        MakeDb(old & "/Jezici.sqlite", "Jezici.sql")
        File.WriteAllText(old & "/config.xml", "<config/>")
        File.WriteAllText(old & "/Licenca.license", "licenca")
        File.WriteAllText(old & "/3/Logo.png", "logo")
        SetRegistry("SOFTWARE\Drabera\Fakturiranje\Move", "Move", "0")

        ' Spaces in the destination are passed as "<SPACE>", and the run must still copy
        ' everything there.
        Assert.Equal(0, Run("MOVE*" & old & "¸" & Base.Replace(" ", "<SPACE>")))

        ' Data files, the licence, a firm's logo and the Fiskalizacija IN and OUT folders of the
        ' base and of firm 3 must all exist at the destination.
        For Each name As String In {"Data/Baza.db", "config.xml", "Licenca.license", "3/Logo.png",
                                    "Fiskalizacija/IN", "Fiskalizacija/OUT", "3/Fiskalizacija/IN", "3/Fiskalizacija/OUT"}
            Assert.True(File.Exists(Base & "/" & name) OrElse Directory.Exists(Base & "/" & name), name)
        Next
        Assert.Equal("0|Osnovno", Sql(Base & "/Baza.db", "SELECT ID, Naziv FROM Skladista"))
        Assert.Equal("0|Osnovno", Sql(Base & "/3/Baza.db", "SELECT ID, Naziv FROM Skladista"))
        Assert.Equal("17", Sql(Base & "/Jezici.sqlite", "SELECT GID FROM Jezici WHERE ID = 1"))
        ' Both the move flag and the update flag are expected to end at "1".
        Assert.Equal("1", GetRegistry("SOFTWARE\Drabera\Fakturiranje\Move", "Move"))
        Assert.Equal("1", GetRegistry(UpdateKey, "UpdateBaze"))
    End Sub

    <Fact>
    Public Sub LicenceMakesTheFirmFolderOnce()
        Dim folder As String = Temp & "/lic"
        MakeDb(folder & "/Data/Baza.db")

        Assert.Equal(0, Run("LICENCA*" & folder & "¸3"))

        ' The firm folder 3 did not exist before, so its database and its Fiskalizacija folders
        ' are made by this run.
        Assert.Equal("Vijak" & vbLf & "Matica", Sql(folder & "/3/Baza.db", "SELECT Naziv FROM Artikli ORDER BY ID"))
        Assert.True(Directory.Exists(folder & "/3/Fiskalizacija/IN"))
        Assert.True(Directory.Exists(folder & "/3/Fiskalizacija/OUT"))

        ' The fixture holds one Partneri row, so a count of 2 after the second run (1 existing
        ' plus 1 inserted) shows the database was kept and not made again.
        Sql(folder & "/3/Baza.db", "INSERT INTO Partneri (Naziv) VALUES ('Nova firma')")
        Assert.Equal(0, Run("LICENCA*" & folder & "¸3"))
        Assert.Equal("2", Sql(folder & "/3/Baza.db", "SELECT count(*) FROM Partneri"))

        ' A firm that is not a number shows one message box and makes no folder, leaving only 3
        ' and Data.
        Assert.Equal(1, Run("LICENCA*" & folder & "¸x"))
        Assert.Equal({"3", "Data"}, Directory.GetDirectories(folder).Select(Function(d) Path.GetFileName(d)).Order())
    End Sub

End Class
