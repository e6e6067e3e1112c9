Imports System.IO
Imports System.Data.SQLite

Partial Public Class DataDirectorySetup
    ''' <summary>
    ''' Opens the firm's Baza.db, or the file at _FilePath, and brings it to the current schema
    ''' in place. When no path is given, it then updates the shared Jezici.sqlite. Each step
    ''' checks for what it adds, so running it again on an up-to-date database changes only the
    ''' parts that always rerun: relinking, views, triggers and VACUUM.
    ''' </summary>
    Public Sub New(ByVal ID_Firme As Integer, Optional ByVal _FilePath As String = Nothing)

        ' All flags start as False. The table scan sets a flag only when it sees that table,
        ' and the blocks after the loop create whatever is still False.
        Dim PostojeFakturaArtikliProlazni, PostojeAvansRacun, ImaBlagajna, PostojeArtikliCjenici, PostojeDostavnice, PostojeDobavljaciDostavnice, PostojeDostavniceMalo, PostojeDostavnicaFaktura, PostojiFiskalizacija, PostojeFondovi, PostojeGrupePartnera, PostojeArtikliInoNaziv, PostojeInventure, PostojeBankaIzvodi, banke_izvodi_prometi_novi, PostojiFIFOLIFO, PostojeMailAdrese, PostojeMailPoruke, postoje_nabavne_akcije, PostojeNacinPlacanja, PostojeNormativ, PostojeNormativPravi, PostojeOperateri, PostojeKontakti, PostojePartneriPrivitci, PostojePlaner, PostojePredlosciKomentari, PostojePrivitci, PostojeProdajaRate, PostojeSkladista, ArtikliSlikePostoje, PostojeFakturePlacanje, PostojeUFakturePlacanje, PostojeValute, PostojeVozila, PostojeZabiljeske, PostojeZirac, DodanFakturaArtikliDodatniTekst, DodanDostavnicaArtikliDodatniTekst As Boolean

        ' The return value is not used, and this runs before the connection string is built.
        Call NapraviDirektorije(0)
        Dim sProvjera As String

        Dim cnString = String.Empty
        sProvjera = String.Empty

        ' An explicit _FilePath takes priority, and ID_Firme is then not used to build the
        ' path.
        If Not _FilePath Is Nothing Then
            cnString = "Data Source=" & _FilePath & ";Version=3;New=False;Compress=True;"
        Else
            ' ID_Firme 0 uses Baza.db directly in the base folder. Any other value uses a
            ' subfolder named after the number; for example, 5 gives "<base>\5\Baza.db".
            If ID_Firme = 0 Then
                Me.imaDodatak = False
            Else
                Me.imaDodatak = True
            End If
            ' The base folder lives under CommonApplicationData, so it is shared by every
            ' Windows user on the machine.
            Me.putdodir = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Drabera d.o.o.\DrabeRauriranje"

            If imaDodatak = True Then
                cnString = "Data Source=" & Me.putdodir & "\" & ID_Firme.ToString() & "\Baza.db;Version=3;New=False;Compress=True;"
            Else
                cnString = "Data Source=" & Me.putdodir & "\Baza.db;Version=3;New=False;Compress=True;"
            End If
        End If


        ' With an explicit path, putdodir is not set in this constructor, so the block runs
        ' only for a non-empty _FilePath. An empty-string _FilePath skips the whole upgrade.
        If (Not Me.putdodir Is Nothing AndAlso Me.putdodir.Length > 0) OrElse (Not _FilePath Is Nothing AndAlso _FilePath.Length > 0) Then

            ' The Using block owns the connection for both the Baza.db pass and the Jezici.sqlite
            ' pass, and disposes it on every exit, including the early Return statements inside
            ' the Catch blocks.
            Using connection As SQLiteConnection = New SQLiteConnection(cnString)

                ' There is no surrounding transaction. Every statement is committed as it
                ' runs, so a failure leaves all earlier changes in place, and the existence
                ' checks let the next run continue from there.
                Try

                    ' Opening is inside the Try, so a missing folder, a locked file or a bad path
                    ' ends this pass in the Catch with the message box, not with an exception to
                    ' the caller.
                    connection.Open()
                    ' The type column is carried into the DataTable on purpose: the same table
                    ' later also receives the index rows, and each pass then filters by type with
                    ' DataTable.Select.
                    Dim command As SQLiteCommand = New SQLiteCommand("SELECT name, sql, type FROM SQLITE_MASTER where type='table'", connection)

                    ' While this reader is open the connection is busy with it, so no ALTER or
                    ' UPDATE can run on the same command until the reader is closed below.
                    Dim reader As SQLiteDataReader = command.ExecuteReader()

                    ' odt holds a copy of sqlite_master rows, so the schema checks read a fixed
                    ' picture of the database rather than a live query.
                    Dim odt As DataTable
                    ' slovo holds the text searched for in sProvjera before each index is created.
                    ' It is a single index name, or in two cases a whole CREATE statement.
                    Dim slovo As String
                    ' drr is refilled twice in this pass: first with the table rows, then with the
                    ' index rows, and each time it is sorted by name.
                    Dim drr As DataRow()
                    ' The same counter serves the table loop and, later, the index loop.
                    Dim i As Integer

                    'Create a new DataTable.
                    odt = New DataTable()

                    'Add three columns to the DataTable.
                    odt.Columns.Add("naziv", GetType(String))
                    odt.Columns.Add("sql", GetType(String))
                    odt.Columns.Add("type", GetType(String))

                    ' The rows are copied into a DataTable and the reader is closed first,
                    ' because the loop below runs ALTER, DROP and UPDATE statements on the
                    ' same command and connection.
                    With reader
                        Do While .Read()
                            ' Item(1) is the stored CREATE text. If it were DBNull, ToString would
                            ' give an empty string, every Contains check would fail, and the
                            ' branch would try to add every column again.
                            odt.Rows.Add(.Item(0), .Item(1), .Item(2))
                        Loop
                        ' Closing here releases the connection so that the same command object can
                        ' run every ALTER, UPDATE and CREATE that follows.
                        .Close()
                    End With

                    ' drr is a snapshot taken before any change in this loop. Columns added in
                    ' one branch are not visible to later checks in the same run, and tables
                    ' renamed or created here are handled only on the next run. Sorting by
                    ' name fixes the order in which the branches run.
                    drr = odt.Select("type = 'table'", "naziv")

                    ' Each row is handled once. A table that appears more than once under
                    ' different letter case would be handled once per spelling, because the Case
                    ' labels compare the text exactly.
                    For i = 0 To drr.Length - 1

                        ' Select Case compares the table name exactly and with case, while SQLite
                        ' table names ignore case. A table stored as "artikli" therefore matches
                        ' no branch, its flag stays False, and a CREATE without IF NOT EXISTS
                        ' would fail for it.
                        Select Case drr(i)(0).ToString()
                            Case "ArtikliFIFOLIFO"
                                ' Only the flag is set for ArtikliFIFOLIFO, because the table has
                                ' no columns added after it was first created.
                                PostojiFIFOLIFO = True
                            Case "FiskalizacijaRacuni"
                                ' Any of the three fiscal tables sets this one flag, so the
                                ' creation block after the loop runs only when none of the three
                                ' exist.
                                PostojiFiskalizacija = True
                            Case "FiskalizacijaPrijave"
                                PostojiFiskalizacija = True
                                ' Each column check is a substring test on the stored CREATE
                                ' statement, not a lookup of column names. Any column, default
                                ' or constraint whose text contains the word counts, so a
                                ' table with SkontoPosto already passes a check for Skonto.
                                If Not drr(i)(1).ToString().Contains("Demo") Then
                                    ' Existing registration rows get Demo 0.
                                    command.CommandText = "ALTER TABLE FiskalizacijaPrijave ADD Demo INTEGER DEFAULT (0)"
                                    ' Adding Demo with a default of 0 gives every existing
                                    ' registration the value 0 without a separate UPDATE, since
                                    ' SQLite fills the new column from the default.
                                    command.ExecuteNonQuery()
                                End If
                            Case "FiskalizacijaPoslovneJedinicePrijave"
                                PostojiFiskalizacija = True
                                If Not drr(i)(1).ToString().Contains("Demo") Then
                                    ' The business-unit registrations get the same Demo column and
                                    ' default as FiskalizacijaPrijave, so both tables answer the
                                    ' same Demo filter.
                                    command.CommandText = "ALTER TABLE FiskalizacijaPoslovneJedinicePrijave ADD Demo INTEGER DEFAULT (0)"
                                    command.ExecuteNonQuery()
                                End If
                            Case "Blagajna"
                                ' Only the flag is set. BlagajnaPrometi has its own branch for new
                                ' columns but no flag, so it is never created alone.
                                ImaBlagajna = True
                            Case "BlagajnaPrometi"
                                If Not drr(i)(1).ToString().Contains("Stavka") Then
                                    ' Stavka has no default, so existing cash-register entries get
                                    ' NULL.
                                    command.CommandText = "ALTER TABLE BlagajnaPrometi ADD Stavka TEXT"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Konto") Then
                                    ' Konto is checked separately from Stavka, so a table that has
                                    ' only one of them gets only the missing one.
                                    command.CommandText = "ALTER TABLE BlagajnaPrometi ADD Konto TEXT"
                                    command.ExecuteNonQuery()
                                End If
                            Case "ArtikliCjenici"
                                ' This flag stands for all three price-list tables, which are
                                ' created together after the loop.
                                PostojeArtikliCjenici = True
                            Case "PartneriPrivitci"
                                ' Only the flag is set; the attachment table for partners has no
                                ' added columns.
                                PostojePartneriPrivitci = True
                            Case "AvansRacun"
                                PostojeAvansRacun = True
                                If Not drr(i)(1).ToString().Contains("MailCheck") Then
                                    ' MailCheck has no default, so existing advance invoices get
                                    ' NULL.
                                    command.CommandText = "ALTER TABLE AvansRacun ADD MailCheck DATETIME"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDFiskalizacija") Then
                                    ' IDFiskalizacija is left NULL for existing rows. The same
                                    ' column is checked in Fakture and FaktureMalo below.
                                    command.CommandText = "ALTER TABLE AvansRacun ADD IDFiskalizacija INTEGER"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("StornoREF") Then
                                    ' StornoREF starts NULL, and the StornoREF pass at the end of
                                    ' the run is also applied to AvansRacun through the two text
                                    ' replacements.
                                    command.CommandText = "ALTER TABLE AvansRacun ADD StornoREF INTEGER"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("BrojDodatno") Then
                                    ' BrojDodatno is a free text number suffix with no default, so
                                    ' existing rows get NULL.
                                    command.CommandText = "ALTER TABLE AvansRacun ADD BrojDodatno TEXT"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Jedinica") Then
                                    ' SQLite accepts a NOT NULL column in ALTER TABLE ADD only
                                    ' when it has a non-null default. That default also
                                    ' becomes the value of every existing row, here 1.
                                    command.CommandText = "ALTER TABLE AvansRacun ADD Jedinica  DECIMAL NOT NULL DEFAULT (1)"
                                    ' Any earlier column whose stored text contains "Jedinica"
                                    ' makes this check pass, so the substring test decides what is
                                    ' treated as present.
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Tecaj") Then
                                    command.CommandText = "ALTER TABLE AvansRacun ADD Tecaj  DECIMAL NOT NULL DEFAULT (1)"
                                    ' Tecaj goes in with the same NOT NULL DEFAULT (1) form as
                                    ' Jedinica, so each existing advance invoice has a rate of 1.
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IspisJezik") Then
                                    command.CommandText = "ALTER TABLE AvansRacun ADD IspisJezik INTEGER NOT NULL DEFAULT (0)"
                                    ' IspisJezik 0 is given to every existing advance invoice by
                                    ' the default.
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDValuta") Then
                                    ' Existing advance invoices get IDValuta 0 because the
                                    ' column is NOT NULL.
                                    command.CommandText = "ALTER TABLE AvansRacun ADD IDValuta   INTEGER NOT NULL DEFAULT (0)"
                                    command.ExecuteNonQuery()
                                End If
                            Case "DostavnicaMaloNormativ"
                                If Not drr(i)(1).ToString().Contains("NormativNabCijena") Then
                                    ' The normative price column starts NULL on existing rows. The
                                    ' insert trigger created after the loop fills it only for rows
                                    ' inserted from then on.
                                    command.CommandText = "ALTER TABLE DostavnicaMaloNormativ ADD NormativNabCijena DECIMAL"
                                    command.ExecuteNonQuery()
                                End If
                            Case "DostavnicaNormativ"
                                If Not drr(i)(1).ToString().Contains("NormativNabCijena") Then
                                    ' DostavnicaNormativ gets the same nullable price column; old
                                    ' normative rows keep NULL.
                                    command.CommandText = "ALTER TABLE DostavnicaNormativ ADD NormativNabCijena DECIMAL"
                                    command.ExecuteNonQuery()
                                End If
                            Case "FakturaMaloNormativ"
                                If Not drr(i)(1).ToString().Contains("NormativNabCijena") Then
                                    ' Retail invoice normatives get NormativNabCijena with no
                                    ' default, matching the other normative tables.
                                    command.CommandText = "ALTER TABLE FakturaMaloNormativ ADD NormativNabCijena DECIMAL"
                                    command.ExecuteNonQuery()
                                End If
                            Case "FakturaNormativ"
                                If Not drr(i)(1).ToString().Contains("NormativNabCijena") Then
                                    ' Wholesale invoice normatives follow the same rule; only new
                                    ' inserts with Artikal = 1 get a price from the trigger.
                                    command.CommandText = "ALTER TABLE FakturaNormativ ADD NormativNabCijena DECIMAL"
                                    command.ExecuteNonQuery()
                                End If
                            Case "RateOsnovniArtikliNormativ"
                                If Not drr(i)(1).ToString().Contains("NormativNabCijena") Then
                                    ' RateOsnovniArtikliNormativ has no insert trigger among those
                                    ' created after the loop, so its new column is filled only by
                                    ' whatever code writes these rows.
                                    command.CommandText = "ALTER TABLE RateOsnovniArtikliNormativ ADD NormativNabCijena DECIMAL"
                                    command.ExecuteNonQuery()
                                End If
                            Case "BankaIzvodiPrometiNovi"
                                ' The flag name matches the view that the block after the loop
                                ' builds on top of this table.
                                banke_izvodi_prometi_novi = True
                                If Not drr(i)(1).ToString().Contains("rbr") Then
                                    ' The sort-order column gets 0 for every existing transaction.
                                    ' It is NOT NULL only in tables created by the block after the
                                    ' loop.
                                    command.CommandText = "ALTER TABLE BankaIzvodiPrometiNovi ADD rbr INTEGER default 0"
                                    command.ExecuteNonQuery()
                                End If
                            Case "DostavnicaMaloPrivitci"
                                ' All nine attachment tables in these branches share one flag. One
                                ' present table is enough to skip creating all ten.
                                PostojePrivitci = True

                            Case "DostavnicaPrivitci"
                                PostojePrivitci = True

                            Case "FaktureMaloPrivitci"
                                PostojePrivitci = True

                            Case "FakturePrivitci"
                                PostojePrivitci = True

                            Case "NarudzbenicaPrivitci"
                                PostojePrivitci = True

                            Case "PonudePrivitci"
                                PostojePrivitci = True

                            Case "PovratDobavljacimaPrivitci"
                                PostojePrivitci = True

                            Case "PovratKupcimaPrivitci"
                                PostojePrivitci = True

                            Case "UFakturePrivitci"
                                ' UFakturePrivitci is the only attachment table with a column
                                ' check; the others only set the flag.
                                PostojePrivitci = True
                                If Not drr(i)(1).ToString().Contains("IDUFaktura") Then
                                    ' A plain ADD cannot move data between columns, so the
                                    ' table is copied under a temporary name, recreated with
                                    ' IDUFaktura, filled from the old IDFaktura values, and
                                    ' the copy is dropped. ID, FileName and File keep their
                                    ' values.
                                    command.CommandText = "ALTER TABLE ""UFakturePrivitci"" RENAME TO ""oXHFcGcd04oXHFcGcd04_UFakturePrivitci"";CREATE TABLE ""UFakturePrivitci"" (""ID"" INTEGER PRIMARY KEY  NOT NULL ,""IDUFaktura"" INTEGER NOT NULL ,""FileName"" TEXT NOT NULL ,""File"" TEXT NOT NULL );INSERT INTO ""UFakturePrivitci"" SELECT ""ID"",""IDFaktura"",""FileName"",""File"" FROM ""oXHFcGcd04oXHFcGcd04_UFakturePrivitci"";DROP TABLE ""oXHFcGcd04oXHFcGcd04_UFakturePrivitci"""
                                    ' The statements in the batch run one after another in this
                                    ' single call, and each one sees the changes of the previous
                                    ' ones.
                                    command.ExecuteNonQuery()
                                End If
                            Case "FakturaArtikliProlazni"
                                ' This flag covers all three pass-through line tables, which are
                                ' created together after the loop.
                                PostojeFakturaArtikliProlazni = True
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' Skonto and SkontoPosto both default to 0, so existing lines
                                    ' carry no cash discount.
                                    command.CommandText = "ALTER TABLE FakturaArtikliProlazni ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' SkontoPosto contains the text Skonto, so a table that
                                    ' already has SkontoPosto is taken to have both.
                                    command.CommandText = "ALTER TABLE FakturaArtikliProlazni ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                            Case "FakturaArtikliMaloProlazni"
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' The retail pass-through lines get the same pair of discount
                                    ' columns as the wholesale ones.
                                    command.CommandText = "ALTER TABLE FakturaArtikliMaloProlazni ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE FakturaArtikliMaloProlazni ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                            Case "PonudaArtikliProlazni"
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' Offer pass-through lines get the same pair, with the same
                                    ' single check on Skonto.
                                    command.CommandText = "ALTER TABLE PonudaArtikliProlazni ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE PonudaArtikliProlazni ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                            Case "PredlosciKomentari"
                                ' PredlosciKomentari has no added columns, so only its flag is
                                ' recorded.
                                PostojePredlosciKomentari = True
                            Case "BankaIzvodi"
                                ' Only BankaIzvodi sets this flag; the bank statement lines, their
                                ' link table and their view are all tied to it after the loop.
                                PostojeBankaIzvodi = True
                            Case "ArtikliSlike"
                                ' This one flag decides whether all four image tables are created.
                                ArtikliSlikePostoje = True
                                If Not drr(i)(1).ToString().Contains("SlikaFile") Then
                                    ' NOT NULL needs a non-null default in ALTER TABLE ADD, so
                                    ' existing image rows get an empty string.
                                    command.CommandText = "ALTER TABLE ArtikliSlike ADD SlikaFile TEXT NOT NULL DEFAULT ''"
                                    command.ExecuteNonQuery()
                                End If
                            Case "UslugeSlike"
                                If Not drr(i)(1).ToString().Contains("SlikaFile") Then
                                    ' Service images get the same SlikaFile column with the empty
                                    ' default.
                                    command.CommandText = "ALTER TABLE UslugeSlike ADD SlikaFile TEXT NOT NULL DEFAULT ''"
                                    command.ExecuteNonQuery()
                                End If
                            Case "NormativPraviSlike"
                                If Not drr(i)(1).ToString().Contains("SlikaFile") Then
                                    ' Normative images follow the same pattern as article images.
                                    command.CommandText = "ALTER TABLE NormativPraviSlike ADD SlikaFile TEXT NOT NULL DEFAULT ''"
                                    command.ExecuteNonQuery()
                                End If
                            Case "PartneriSlike"
                                If Not drr(i)(1).ToString().Contains("SlikaFile") Then
                                    ' Partner images get SlikaFile with the same empty default.
                                    command.CommandText = "ALTER TABLE PartneriSlike ADD SlikaFile TEXT NOT NULL DEFAULT ''"
                                    command.ExecuteNonQuery()
                                End If
                            Case "Fondovi"
                                ' Only the flag is set here. The fund tables, their default rows
                                ' and the fund reset of articles depend on it after the loop.
                                PostojeFondovi = True

                            Case "Vozila"
                                ' Vozila has no added columns; the flag only prevents the table
                                ' from being created again.
                                PostojeVozila = True

                            Case "Operateri"
                                PostojeOperateri = True
                                If Not drr(i)(1).ToString().Contains("OIB") Then
                                    ' The operator tax number has no default, so existing
                                    ' operators get NULL. The Operateri repair after the loop
                                    ' works on this column.
                                    command.CommandText = "ALTER TABLE ""Operateri"" ADD  ""OIB"" TEXT"
                                    command.ExecuteNonQuery()
                                End If
                            Case "GrupePartnera"
                                ' When this flag stays False, the block after the loop also adds
                                ' IDGrupa to Partneri.
                                PostojeGrupePartnera = True

                            Case "Skladista"
                                ' When this flag stays False, the block after the loop also adds
                                ' IDSkladiste to Artikli and seeds warehouse 0.
                                PostojeSkladista = True

                            Case "Artikli"
                                If Not drr(i)(1).ToString().Contains("IDDobavljac") Then
                                    ' IDDobavljac is added without a default, so each article is
                                    ' NULL until the backfill that follows.
                                    command.CommandText = "ALTER TABLE ""Artikli"" ADD  ""IDDobavljac"" INTEGER"
                                    command.ExecuteNonQuery()
                                    ' For each article, the supplier is the Partner on the
                                    ' latest non-cancelled incoming invoice that has it as an
                                    ' article line. If there is none, the latest non-cancelled
                                    ' supplier delivery note is used, and if that is also
                                    ' missing the supplier is NULL. This runs only once, when
                                    ' the column is first added.
                                    command.CommandText = "UPDATE Artikli SET IDDobavljac = ifnull((SELECT Partner FROM  UFaktureArtikli LEFT OUTER JOIN UFakture ON IDUFaktura = UFakture.ID WHERE artikal = 1 AND IDArtikal = Artikli.ID AND storno = 0 ORDER BY Datum DESC limit 1),(SELECT Partner FROM  DostavniceDobavljacaArtikli LEFT OUTER JOIN DostavniceDobavljaca ON IDDostavnica = DostavniceDobavljaca.ID WHERE IDArtikal = Artikli.ID AND storno = 0 ORDER BY Datum DESC limit 1))"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Kataloski") Then
                                    ' Kataloski is a text column with no default, so existing
                                    ' articles get NULL.
                                    command.CommandText = "ALTER TABLE ""Artikli"" ADD  ""Kataloski"" TEXT"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Aktivan") Then
                                    ' The NOT NULL DEFAULT 1 form makes every existing article
                                    ' active.
                                    command.CommandText = "ALTER TABLE ""Artikli"" ADD  ""Aktivan"" INTEGER NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("PocetnoStanje") Then
                                    ' The starting stock is 0 for every existing article.
                                    command.CommandText = "ALTER TABLE ""Artikli"" ADD  ""PocetnoStanje"" DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDFond") Then
                                    ' IDFond is NULL for now. It is set only by the UPDATE in the
                                    ' fund block after the loop, and only on the run that creates
                                    ' Fondovi.
                                    command.CommandText = "ALTER TABLE ""Artikli"" ADD  ""IDFond"" INTEGER"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("PocetnaNabavna") Then
                                    ' The starting purchase price is 0 for every existing article.
                                    command.CommandText = "ALTER TABLE ""Artikli"" ADD  ""PocetnaNabavna"" DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("MaloprodajnaCijena") Then
                                    ' The DEFAULT 0 is filled in first, and the UPDATE below then
                                    ' replaces it with Cijena on every row.
                                    command.CommandText = "ALTER TABLE ""Artikli"" ADD  ""MaloprodajnaCijena"" DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' Existing articles get a retail price equal to their
                                    ' current Cijena, so nothing changes until someone edits
                                    ' it.
                                    command.CommandText = "UPDATE Artikli SET MaloprodajnaCijena=Cijena"
                                    command.ExecuteNonQuery()
                                End If

                            Case "DostavniceDobavljaca"
                                ' When the flag stays False, the block after the loop creates this
                                ' table and its line table with all columns. The index block also
                                ' uses the flag to add their indexes.
                                PostojeDobavljaciDostavnice = True

                                If Not drr(i)(1).ToString().Contains("Kvacica") Then
                                    ' Kvacica is a check mark that starts at 0 for every existing
                                    ' supplier delivery note.
                                    command.CommandText = "ALTER TABLE ""DostavniceDobavljaca"" ADD  ""Kvacica"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Ovisni") Then
                                    ' Ovisni starts at 0 on every existing supplier delivery note.
                                    command.CommandText = "ALTER TABLE DostavniceDobavljaca ADD Ovisni DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' The operator is -1 on existing notes. The same -1 default is
                                    ' used for IDOperater on every document table in this loop.
                                    command.CommandText = "ALTER TABLE DostavniceDobavljaca ADD IDOperater INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' Only the header discount is added here; the line table gets
                                    ' Skonto and SkontoPosto in its own branch.
                                    command.CommandText = "ALTER TABLE DostavniceDobavljaca ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                            Case "DostavniceDobavljacaArtikli"

                                If Not drr(i)(1).ToString().Contains("Ovisni") Then
                                    ' Line-level Ovisni starts at 0, the same as the header
                                    ' column.
                                    command.CommandText = "ALTER TABLE DostavniceDobavljacaArtikli  ADD Ovisni DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("DodatniTekst") Then
                                    ' Unlike the customer line tables, adding DodatniTekst here
                                    ' sets no backfill flag, so existing supplier lines keep NULL.
                                    command.CommandText = "ALTER TABLE DostavniceDobavljacaArtikli  ADD ""DodatniTekst"" TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDSkladiste") Then
                                    ' IDSkladiste starts NULL on existing supplier delivery lines.
                                    command.CommandText = "ALTER TABLE DostavniceDobavljacaArtikli  ADD IDSkladiste INTEGER"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' The line discount pair is added under one check on Skonto,
                                    ' as in the other line tables.
                                    command.CommandText = "ALTER TABLE DostavniceDobavljacaArtikli ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE DostavniceDobavljacaArtikli ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("MaloprodajnaCijena") Then
                                    ' The DEFAULT 0 is set first and then replaced on every row by
                                    ' the copy from ProdCijena below.
                                    command.CommandText = "ALTER TABLE DostavniceDobavljacaArtikli ADD MaloprodajnaCijena DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' The retail price on supplier delivery-note lines starts
                                    ' as a copy of ProdCijena.
                                    command.CommandText = "UPDATE DostavniceDobavljacaArtikli SET MaloprodajnaCijena = ProdCijena"
                                    command.ExecuteNonQuery()
                                End If

                            Case "PonudaArtikliIno"
                                ' Only PonudaArtikliIno sets this flag, and it stands for all
                                ' three foreign-name tables created after the loop.
                                PostojeArtikliInoNaziv = True

                            Case "FakturaArtikli"
                                If Not drr(i)(1).ToString().Contains("DodatniTekst") Then
                                    ' The new DodatniTekst is NULL on every existing line, which
                                    ' is what the backfill after the loop looks for.
                                    command.CommandText = "ALTER TABLE FakturaArtikli ADD ""DodatniTekst"" TEXT"
                                    command.ExecuteNonQuery()

                                    DodanFakturaArtikliDodatniTekst = True
                                End If
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' Invoice lines get the discount pair under one check.
                                    command.CommandText = "ALTER TABLE FakturaArtikli ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE FakturaArtikli ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                            Case "FakturaArtikliMalo"
                                If Not drr(i)(1).ToString().Contains("DodatniTekst") Then
                                    ' The retail invoice line table sets the same backfill flag,
                                    ' so one new column anywhere triggers the backfill of all five
                                    ' line tables.
                                    command.CommandText = "ALTER TABLE FakturaArtikliMalo ADD ""DodatniTekst"" TEXT"
                                    command.ExecuteNonQuery()
                                    DodanFakturaArtikliDodatniTekst = True
                                End If
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' Retail invoice lines get the same discount pair.
                                    command.CommandText = "ALTER TABLE FakturaArtikliMalo ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE FakturaArtikliMalo ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                            Case "PonudaArtikli"

                                If Not drr(i)(1).ToString().Contains("DodatniTekst") Then
                                    ' Offer lines share the invoice backfill flag, so their new
                                    ' DodatniTekst is filled after the loop together with the
                                    ' invoice lines.
                                    command.CommandText = "ALTER TABLE PonudaArtikli ADD ""DodatniTekst"" TEXT"
                                    command.ExecuteNonQuery()
                                    DodanFakturaArtikliDodatniTekst = True
                                End If
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' Offer lines get the discount pair with defaults of 0.
                                    command.CommandText = "ALTER TABLE PonudaArtikli ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE PonudaArtikli ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                            Case "PeriodOsnovniArtikli"
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' Periodic document lines get the discount pair before their
                                    ' DodatniTekst check.
                                    command.CommandText = "ALTER TABLE PeriodOsnovniArtikli ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE PeriodOsnovniArtikli ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("DodatniTekst") Then
                                    ' Setting the shared flag here also sends the periodic lines
                                    ' through the backfill after the loop.
                                    command.CommandText = "ALTER TABLE PeriodOsnovniArtikli ADD ""DodatniTekst"" TEXT"
                                    command.ExecuteNonQuery()
                                    DodanFakturaArtikliDodatniTekst = True
                                End If

                            Case "RateOsnovniArtikli"
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' SkontoPosto is added before Skonto here. Either order
                                    ' satisfies the single Skonto check on the next run.
                                    command.CommandText = "ALTER TABLE RateOsnovniArtikli ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE RateOsnovniArtikli ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("DodatniTekst") Then
                                    ' Instalment lines join the shared DodatniTekst backfill
                                    ' through the same flag.
                                    command.CommandText = "ALTER TABLE RateOsnovniArtikli ADD ""DodatniTekst"" TEXT"
                                    command.ExecuteNonQuery()
                                    DodanFakturaArtikliDodatniTekst = True
                                End If
                            Case "Periodicni"
                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Periodic documents get the operator column with -1 for
                                    ' existing rows.
                                    command.CommandText = "ALTER TABLE Periodicni ADD ""IDOperater"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                            Case "NabavneAkcije"
                                ' This flag leads to the drop of the old purchase-action and
                                ' order-reply tables after the loop; nothing else is done with
                                ' NabavneAkcije.
                                postoje_nabavne_akcije = True

                            Case "Narudzbenica"
                                If Not drr(i)(1).ToString().Contains("Izradio") Then
                                    ' Izradio has no default, so existing orders get NULL.
                                    command.CommandText = "ALTER TABLE Narudzbenica ADD Izradio TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDDostavnicaDobavljaca") Then
                                    ' The link to a supplier delivery note is NULL for existing
                                    ' orders.
                                    command.CommandText = "ALTER TABLE ""Narudzbenica"" ADD  ""IDDostavnicaDobavljaca"" INTEGER"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Orders get the usual -1 operator default.
                                    command.CommandText = "ALTER TABLE ""Narudzbenica"" ADD  ""IDOperater"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Kvacica") Then
                                    ' Orders get the check mark column, starting at 0.
                                    command.CommandText = "ALTER TABLE ""Narudzbenica"" ADD  ""Kvacica"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                            Case "Planer"
                                ' Only the flag is set; Planer and its date indexes come from the
                                ' blocks after the loop.
                                PostojePlaner = True

                            Case "UFakturePlacanje"
                                ' When this flag stays False, the block after the loop creates the
                                ' payments table and moves the old paid flags into it.
                                PostojeUFakturePlacanje = True

                            Case "Valute"
                                ' When this flag stays False, the block after the loop creates
                                ' both Valute and Tecaj and seeds five currencies.
                                PostojeValute = True

                                If Not drr(i)(1).ToString().Contains("Osnovna") Then
                                    ' On an upgraded Valute table every currency gets Osnovna 0,
                                    ' including HRK. Only the creation block after the loop marks
                                    ' HRK as 1.
                                    command.CommandText = "ALTER TABLE Valute ADD ""Osnovna"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                ' The four print-name columns are added together, then filled
                                ' for the known codes. The last UPDATE gives every other code
                                ' the same forms as HRK, so no currency is left with the empty
                                ' default.
                                If Not drr(i)(1).ToString().Contains("NazivIspis") Then
                                    ' NazivIspis also stands for the other three print columns,
                                    ' because all four are added together in this block.
                                    command.CommandText = "ALTER TABLE Valute ADD ""NazivIspis"" TEXT NOT NULL  DEFAULT ''"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE Valute ADD ""PodNazivIspis"" TEXT NOT NULL  DEFAULT ''"
                                    command.ExecuteNonQuery()

                                    command.CommandText = "ALTER TABLE Valute ADD ""NazivIspisMnozina"" TEXT NOT NULL  DEFAULT ''"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE Valute ADD ""PodNazivIspisMnozina"" TEXT NOT NULL  DEFAULT ''"
                                    command.ExecuteNonQuery()
                                    ' Each UPDATE matches on the stored Sifra text exactly, so the
                                    ' case of the code must be the same as here.
                                    command.CommandText = "UPDATE Valute SET NazivIspis='kuna', PodNazivIspis='lipa', NazivIspisMnozina='kune', PodNazivIspisMnozina='lipe' WHERE Sifra='HRK'"
                                    command.ExecuteNonQuery()
                                    ' EUR gets English singular and plural forms for the main and
                                    ' sub unit.
                                    command.CommandText = "UPDATE Valute SET NazivIspis='euro', PodNazivIspis='cent', NazivIspisMnozina='euros', PodNazivIspisMnozina='cents' WHERE Sifra='EUR'"
                                    command.ExecuteNonQuery()
                                    ' USD rows get the dollar and cent forms.
                                    command.CommandText = "UPDATE Valute SET NazivIspis='dollar', PodNazivIspis='cent', NazivIspisMnozina='dollars', PodNazivIspisMnozina='cents' WHERE Sifra='USD'"
                                    command.ExecuteNonQuery()
                                    ' Both 'JEN' and 'JPY' are covered, so either stored code
                                    ' gets the yen forms.
                                    command.CommandText = "UPDATE Valute SET NazivIspis='yen', PodNazivIspis='sen', NazivIspisMnozina='yens', PodNazivIspisMnozina='sens' WHERE Sifra='JEN' OR Sifra='JPY'"
                                    command.ExecuteNonQuery()
                                    ' Only the code KM is matched here; a row stored under another
                                    ' code for this currency falls to the last UPDATE.
                                    command.CommandText = "UPDATE Valute SET NazivIspis='marka', PodNazivIspis='fening', NazivIspisMnozina='marke', PodNazivIspisMnozina='feninga' WHERE Sifra='KM'"
                                    command.ExecuteNonQuery()
                                    ' MKD gets denar forms; its singular and plural sub-unit words
                                    ' are the same.
                                    command.CommandText = "UPDATE Valute SET NazivIspis='denar', PodNazivIspis='deni', NazivIspisMnozina='denara', PodNazivIspisMnozina='deni' WHERE Sifra='MKD'"
                                    command.ExecuteNonQuery()
                                    ' RSD gets dinar and para forms.
                                    command.CommandText = "UPDATE Valute SET NazivIspis='dinar', PodNazivIspis='para', NazivIspisMnozina='dinara', PodNazivIspisMnozina='pare' WHERE Sifra='RSD'"
                                    command.ExecuteNonQuery()
                                    ' The list repeats every code handled above, so no row is
                                    ' written by two UPDATEs in this block.
                                    command.CommandText = "UPDATE Valute SET NazivIspis='kuna', PodNazivIspis='lipa', NazivIspisMnozina='kune', PodNazivIspisMnozina='lipe' WHERE Sifra NOT IN ('HRK','EUR', 'USD', 'JEN', 'JPY', 'KM', 'MKD', 'RSD')"
                                    command.ExecuteNonQuery()
                                End If


                            Case "NacinPlacanja"
                                ' This flag decides whether payment methods 0 and 1 are seeded
                                ' after the loop.
                                PostojeNacinPlacanja = True
                                If Not drr(i)(1).ToString().Contains("Oznaka") Then
                                    ' Oznaka has no default, so existing payment methods get NULL.
                                    command.CommandText = "ALTER TABLE NacinPlacanja ADD ""Oznaka"" TEXT"
                                    command.ExecuteNonQuery()
                                End If

                            Case "Porezi"

                                If Not drr(i)(1).ToString().Contains("Vrsta") Then
                                    ' Vrsta is added with no default, so existing tax rows get
                                    ' NULL.
                                    command.CommandText = "ALTER TABLE Porezi ADD ""Vrsta"" INTEGER "
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Stopa1") Then
                                    ' The second rate Stopa1 starts at 0, so Stopa + Stopa1 equals
                                    ' Stopa for every existing tax until someone edits it.
                                    command.CommandText = "ALTER TABLE Porezi ADD ""Stopa1"" DECIMAL NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Osnovni") Then
                                    ' No tax is marked Osnovni after this column is added, because
                                    ' the default gives 0 to every row.
                                    command.CommandText = "ALTER TABLE ""Porezi"" ADD  ""Osnovni"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                            Case "Zabiljeske"
                                PostojeZabiljeske = True
                                If Not drr(i)(1).ToString().Contains("Vrsta") Then
                                    ' Every existing note is of kind 0.
                                    command.CommandText = "ALTER TABLE Zabiljeske ADD ""Vrsta"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' ADD COLUMN and plain ADD do the same in SQLite; both forms
                                    ' are used in this loop.
                                    command.CommandText = "ALTER TABLE ""Zabiljeske"" ADD COLUMN ""IDOperater"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                            Case "PartneriKontakti"
                                ' Only the flag is set for the partner contacts table.
                                PostojeKontakti = True

                            Case "FakturePlacanje"
                                ' This one flag covers both FakturePlacanje and
                                ' FaktureMaloPlacanje, which are created and filled together after
                                ' the loop.
                                PostojeFakturePlacanje = True

                            Case "ProdajaRate"
                                ' When the flag stays False, the block after the loop creates
                                ' eight tables, from ProdajaRate through PeriodicniIzvrseno.
                                PostojeProdajaRate = True
                                If Not drr(i)(1).ToString().Contains("TrenutniStatus") Then
                                    ' Every existing instalment sale starts as active with 1, and
                                    ' the UPDATE below then marks the finished ones.
                                    command.CommandText = "ALTER TABLE ""ProdajaRate"" ADD COLUMN ""TrenutniStatus"" INTEGER NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                    ' A sale counts as finished (0) when every instalment has
                                    ' a document. For example, BrojRata 3 with 3 Rate rows
                                    ' that have an IDDokument gives 0, and 2 such rows leaves
                                    ' the default 1.
                                    command.CommandText = "UPDATE ProdajaRate SET TrenutniStatus = 0 WHERE (SELECT COUNT(*) FROM Rate WHERE IDProdajaRate = ProdajaRate.ID AND IDDokument IS NOT NULL) = BrojRata"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Instalment sales get the -1 operator default.
                                    command.CommandText = "ALTER TABLE ""ProdajaRate"" ADD COLUMN ""IDOperater"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                            Case "NormativPravi"
                                ' When the flag stays False, the block after the loop creates
                                ' NormativPravi and also the four document normative tables.
                                PostojeNormativPravi = True
                                If Not drr(i)(1).ToString().Contains("IDFond") Then
                                    ' IDFond is NULL here and is set only when Fondovi is created
                                    ' in the same run.
                                    command.CommandText = "ALTER TABLE ""NormativPravi"" ADD  ""IDFond"" INTEGER"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("MaloprodajnaCijena") Then
                                    ' The 0 default is replaced straight away by Cijena, as for
                                    ' articles and services.
                                    command.CommandText = "ALTER TABLE ""NormativPravi"" ADD  ""MaloprodajnaCijena"" DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' Existing normatives take their current Cijena as the
                                    ' retail price.
                                    command.CommandText = "UPDATE NormativPravi SET MaloprodajnaCijena=Cijena"
                                    command.ExecuteNonQuery()
                                End If

                            Case "Normativ"
                                ' Only Normativ sets this flag; NormativArtikli is created only
                                ' together with it.
                                PostojeNormativ = True
                            Case "PonudaDostavnice"
                                ' Either of the two link tables sets the shared flag, so
                                ' FakturaMaloDostavnice is never created alone.
                                PostojeDostavnicaFaktura = True
                            Case "FakturaDostavnice"
                                PostojeDostavnicaFaktura = True

                            Case "Zirac"
                                ' When the flag stays False, Zirac and ZiracPromet are created
                                ' together after the loop.
                                PostojeZirac = True
                                If Not drr(i)(1).ToString().Contains("DatumOtvoren") Then
                                    ' The opening date is NULL for existing bank accounts.
                                    command.CommandText = "ALTER TABLE Zirac ADD DatumOtvoren DATETIME"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IBAN") Then
                                    ' IBAN is added as plain text with no default; existing
                                    ' accounts get NULL.
                                    command.CommandText = "ALTER TABLE Zirac ADD IBAN TEXT"
                                    command.ExecuteNonQuery()
                                End If

                            Case "ZiracPromet"
                                If Not drr(i)(1).ToString().Contains("VrstaDokumenta") Then
                                    ' Every existing bank movement gets document type 0.
                                    command.CommandText = "ALTER TABLE ZiracPromet ADD VrstaDokumenta INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()

                                End If

                            Case "DostavniceMalo"
                                ' The flag matters only when the table is missing. The creation
                                ' block after the loop then writes only the older column set.
                                PostojeDostavniceMalo = True

                                If Not drr(i)(1).ToString().Contains("MailCheck") Then
                                    ' Retail delivery notes get MailCheck with NULL on existing
                                    ' rows.
                                    command.CommandText = "ALTER TABLE DostavniceMalo ADD MailCheck DATETIME"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' Only the header discount is added here. The retail line
                                    ' table gets its discount columns in the DostavnicaArtikli
                                    ' branch.
                                    command.CommandText = "ALTER TABLE DostavniceMalo ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Izradio") Then
                                    ' Izradio is NULL for existing retail delivery notes.
                                    command.CommandText = "ALTER TABLE DostavniceMalo ADD Izradio TEXT"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDKontakt") Then
                                    ' IDKontakt uses -1 as its default, the same form used for
                                    ' operator columns.
                                    command.CommandText = "ALTER TABLE DostavniceMalo ADD IDKontakt INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Vozilo") Then
                                    ' Vozilo is a text column added before IDVozilo. The two are
                                    ' checked on their own, and the text "IDVozilo" also contains
                                    ' "Vozilo".
                                    command.CommandText = "ALTER TABLE DostavniceMalo ADD Vozilo TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Komentar") Then
                                    ' Komentar has no default, so existing rows get NULL.
                                    command.CommandText = "ALTER TABLE DostavniceMalo ADD Komentar TEXT"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("IDVozilo") Then
                                    ' Existing retail delivery notes point at vehicle -1.
                                    command.CommandText = "ALTER TABLE DostavniceMalo ADD IDVozilo INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("IDDostavljac") Then
                                    ' Existing notes point at courier -1.
                                    command.CommandText = "ALTER TABLE ""DostavniceMalo"" ADD COLUMN ""IDDostavljac"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Existing notes get the -1 operator.
                                    command.CommandText = "ALTER TABLE ""DostavniceMalo"" ADD COLUMN ""IDOperater"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("IspisJezik") Then
                                    ' The NOT NULL default gives every existing note print
                                    ' language 0.
                                    command.CommandText = "ALTER TABLE ""DostavniceMalo"" ADD COLUMN ""IspisJezik"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDValuta") Then
                                    ' IDValuta, Jedinica and Tecaj are added as a group and
                                    ' detected by IDValuta only.
                                    command.CommandText = "ALTER TABLE ""DostavniceMalo"" ADD  ""IDValuta"" INTEGER"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""DostavniceMalo"" ADD COLUMN ""Jedinica"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""DostavniceMalo"" ADD COLUMN ""Tecaj"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDPonuda") Then
                                    ' The link to an offer starts NULL.
                                    command.CommandText = "ALTER TABLE ""DostavniceMalo"" ADD  ""IDPonuda"" INTEGER"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Kvacica") Then
                                    ' Retail delivery notes get the check mark with 0.
                                    command.CommandText = "ALTER TABLE ""DostavniceMalo"" ADD  ""Kvacica"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                            Case "Dostavnice"
                                ' As with DostavniceMalo, the flag only matters when the table is
                                ' missing and must be created after the loop.
                                PostojeDostavnice = True
                                If Not drr(i)(1).ToString().Contains("MailCheck") Then
                                    ' The wholesale delivery note columns mirror the retail ones,
                                    ' in a slightly different order.
                                    command.CommandText = "ALTER TABLE Dostavnice ADD MailCheck DATETIME"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' The header discount defaults to 0.
                                    command.CommandText = "ALTER TABLE Dostavnice ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Izradio") Then
                                    ' Izradio starts NULL on existing wholesale notes.
                                    command.CommandText = "ALTER TABLE Dostavnice ADD Izradio TEXT"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("IDKontakt") Then
                                    ' IDKontakt gets the -1 default.
                                    command.CommandText = "ALTER TABLE Dostavnice ADD IDKontakt INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDVozilo") Then
                                    ' Existing notes point at vehicle -1.
                                    command.CommandText = "ALTER TABLE Dostavnice ADD IDVozilo INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Komentar") Then
                                    ' Komentar starts NULL.
                                    command.CommandText = "ALTER TABLE Dostavnice ADD Komentar TEXT"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("IDDostavljac") Then
                                    ' Existing notes get courier -1.
                                    command.CommandText = "ALTER TABLE ""Dostavnice"" ADD COLUMN ""IDDostavljac"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Existing notes get operator -1.
                                    command.CommandText = "ALTER TABLE ""Dostavnice"" ADD COLUMN ""IDOperater"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IspisJezik") Then
                                    ' Print language 0 is given to every existing note.
                                    command.CommandText = "ALTER TABLE ""Dostavnice"" ADD COLUMN ""IspisJezik"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDValuta") Then
                                    ' The currency columns are added as a group; Jedinica and
                                    ' Tecaj default to 1 for existing delivery notes.
                                    command.CommandText = "ALTER TABLE ""Dostavnice"" ADD  ""IDValuta"" INTEGER"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""Dostavnice"" ADD COLUMN ""Jedinica"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""Dostavnice"" ADD COLUMN ""Tecaj"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDPonuda") Then
                                    ' Existing wholesale notes have no linked offer.
                                    command.CommandText = "ALTER TABLE ""Dostavnice"" ADD  ""IDPonuda"" INTEGER"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Kvacica") Then
                                    ' Wholesale delivery notes get the check mark column with 0.
                                    command.CommandText = "ALTER TABLE ""Dostavnice"" ADD  ""Kvacica"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If


                            Case "FaktureArtikliMalo"
                                ' The rename is handled only under the old name.
                                ' FakturaArtikliMalo was not in the snapshot, so its
                                ' DodatniTekst and Skonto checks run on the next start.
                                command.CommandText = "ALTER TABLE FaktureArtikliMalo RENAME TO 'FakturaArtikliMalo'"
                                command.ExecuteNonQuery()
                            Case "UFakture"

                                If Not drr(i)(1).ToString().Contains("Izradio") Then
                                    ' The author of an incoming invoice is NULL for existing rows.
                                    command.CommandText = "ALTER TABLE UFakture ADD Izradio TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Incoming invoices get the -1 operator default.
                                    command.CommandText = "ALTER TABLE ""UFakture"" ADD COLUMN ""IDOperater"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Ovisni") Then
                                    ' The header Ovisni starts at 0. The same check also decides
                                    ' the line column added just below.
                                    command.CommandText = "ALTER TABLE UFakture ADD Ovisni DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' UFaktureArtikli gets Ovisni here together with UFakture.
                                    ' The UFaktureArtikli branch does not check for it.
                                    command.CommandText = "ALTER TABLE UFaktureArtikli  ADD Ovisni DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' Only the header discount is added here; the line discount
                                    ' pair is checked in the UFaktureArtikli branch.
                                    command.CommandText = "ALTER TABLE UFakture ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                ' Placeno and PlacenoDatum are added together, and existing
                                ' incoming invoices start as unpaid (0).
                                If Not drr(i)(1).ToString().Contains("Placeno") Then
                                    ' Placeno defaults to 0. Only rows set to 1 later become
                                    ' entries in UFakturePlacanje if that table is created on a
                                    ' later run.
                                    command.CommandText = "ALTER TABLE UFakture ADD Placeno INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' PlacenoDatum has no default and starts NULL.
                                    command.CommandText = "ALTER TABLE UFakture ADD PlacenoDatum DATETIME"
                                    command.ExecuteNonQuery()

                                End If


                                If Not drr(i)(1).ToString().Contains("Komentar") Then
                                    ' Komentar starts NULL on incoming invoices.
                                    command.CommandText = "ALTER TABLE UFakture ADD Komentar TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Porez") Then

                                    ' Ukupno is added first with no default. It is filled from
                                    ' Sveukupno by the UPDATE below, and only in this same step.
                                    command.CommandText = "ALTER TABLE UFakture ADD Ukupno DECIMAL"
                                    command.ExecuteNonQuery()
                                    ' Porez is added but not filled here, so it stays NULL on
                                    ' existing incoming invoices.
                                    command.CommandText = "ALTER TABLE UFakture ADD Porez DECIMAL"
                                    command.ExecuteNonQuery()
                                    ' Ukupno starts as a copy of Sveukupno for every existing
                                    ' incoming invoice.
                                    command.CommandText = "UPDATE UFakture SET Ukupno = Sveukupno"
                                    command.ExecuteNonQuery()
                                    ' SUM over no rows is NULL, so an incoming invoice without
                                    ' lines gets NULL in Kupovni and Rabat.
                                    command.CommandText = "UPDATE UFakture SET Kupovni = (SELECT SUM(Kupovna * Kolicina) FROM UFaktureArtikli WHERE IDUfaktura = UFakture.ID)"
                                    command.ExecuteNonQuery()
                                    ' Header Rabat becomes the sum of line Rabat × Kolicina; a
                                    ' line with Rabat 1.5 and Kolicina 4 adds 6.
                                    command.CommandText = "UPDATE UFakture SET Rabat = (SELECT SUM(Rabat * Kolicina) FROM UFaktureArtikli WHERE IDUFaktura = UFakture.ID)"
                                    command.ExecuteNonQuery()

                                End If
                                If Not drr(i)(1).ToString().Contains("IDValuta") Then

                                    ' The three currency columns are added together. The
                                    ' presence of IDValuta is taken to mean all three exist.
                                    command.CommandText = "ALTER TABLE ""UFakture"" ADD  ""IDValuta"" INTEGER"
                                    ' IDValuta has no default and is NULL on existing incoming
                                    ' invoices.
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""UFakture"" ADD COLUMN ""Jedinica"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""UFakture"" ADD COLUMN ""Tecaj"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDNacPlac") Then
                                    ' Existing incoming invoices get payment method 0.
                                    command.CommandText = "ALTER TABLE ""UFakture"" ADD COLUMN ""IDNacPlac"" INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDDostavnicaDobavljaca") Then
                                    ' The link to a supplier delivery note starts NULL.
                                    command.CommandText = "ALTER TABLE ""UFakture"" ADD  ""IDDostavnicaDobavljaca"" INTEGER"
                                    command.ExecuteNonQuery()
                                End If

                                ' Model and PozivBroj always come as a pair and are detected
                                ' by Model.
                                If Not drr(i)(1).ToString().Contains("Model") Then
                                    ' Model and PozivBroj start NULL on existing rows.
                                    command.CommandText = "ALTER TABLE UFakture ADD ""Model"" TEXT"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE UFakture ADD ""PozivBroj"" TEXT"
                                    command.ExecuteNonQuery()

                                End If

                            Case "Fakture"
                                If Not drr(i)(1).ToString().Contains("MailCheck") Then
                                    ' Invoices get MailCheck with NULL on existing rows.
                                    command.CommandText = "ALTER TABLE Fakture ADD MailCheck DATETIME"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDFiskalizacija") Then
                                    ' IDFiskalizacija starts NULL on existing invoices.
                                    command.CommandText = "ALTER TABLE Fakture ADD IDFiskalizacija INTEGER"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("StornoREF") Then
                                    ' StornoREF starts NULL. The reverse-link UPDATE at the end of
                                    ' the run fills it for cancelled invoices that another row
                                    ' points at.
                                    command.CommandText = "ALTER TABLE Fakture ADD StornoREF INTEGER"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' The invoice discount defaults to 0.
                                    command.CommandText = "ALTER TABLE Fakture ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Prolazna") Then
                                    ' Prolazna defaults to 0, so existing invoices are not marked
                                    ' as pass-through.
                                    command.CommandText = "ALTER TABLE Fakture ADD Prolazna INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()

                                End If
                                If Not drr(i)(1).ToString().Contains("Izradio") Then
                                    ' Izradio starts NULL.
                                    command.CommandText = "ALTER TABLE Fakture ADD Izradio TEXT"
                                    command.ExecuteNonQuery()

                                End If

                                If Not drr(i)(1).ToString().Contains("DatumOtpreme") Then
                                    ' The column is added first with no default. The UPDATE that
                                    ' follows fills it for every existing invoice.
                                    command.CommandText = "ALTER TABLE Fakture ADD DatumOtpreme DATETIME"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "UPDATE Fakture SET DatumOtpreme = Datum"
                                    ' Existing invoices get a shipping date equal to the
                                    ' invoice date.
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Placeno") Then
                                    ' Existing invoices start as unpaid. The payments block after
                                    ' the loop copies rows with Placeno = 1 only when it creates
                                    ' FakturePlacanje.
                                    command.CommandText = "ALTER TABLE Fakture ADD Placeno INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' PlacenoDatum starts NULL. The payment migration then falls
                                    ' back to Datum for such rows.
                                    command.CommandText = "ALTER TABLE Fakture ADD PlacenoDatum DATETIME"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("BrojDodatno") Then
                                    ' BrojDodatno starts NULL.
                                    command.CommandText = "ALTER TABLE Fakture ADD BrojDodatno TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Komentar") Then
                                    ' Komentar starts NULL.
                                    command.CommandText = "ALTER TABLE Fakture ADD Komentar TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Existing invoices get operator -1.
                                    command.CommandText = "ALTER TABLE Fakture ADD IDOperater INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDNacPlac") Then
                                    ' Payment method 0 is given to existing invoices.
                                    command.CommandText = "ALTER TABLE Fakture ADD IDNacPlac INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IspisJezik") Then
                                    ' Every existing invoice gets print language 0.
                                    command.CommandText = "ALTER TABLE ""Fakture"" ADD COLUMN ""IspisJezik"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDValuta") Then

                                    ' IDValuta stays NULL for existing invoices. Jedinica and
                                    ' Tecaj become 1.
                                    command.CommandText = "ALTER TABLE ""Fakture"" ADD  ""IDValuta"" INTEGER"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""Fakture"" ADD COLUMN ""Jedinica"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""Fakture"" ADD COLUMN ""Tecaj"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Model") Then
                                    ' Model and PozivBroj are checked only by Model.
                                    command.CommandText = "ALTER TABLE Fakture ADD ""Model"" TEXT"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE Fakture ADD ""PozivBroj"" TEXT"
                                    command.ExecuteNonQuery()

                                End If

                            Case "PovratDobavljacima"
                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Returns to suppliers get the -1 operator default.
                                    command.CommandText = "ALTER TABLE ""PovratDobavljacima"" ADD COLUMN ""IDOperater"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If
                            Case "Ponude"
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' The offer discount defaults to 0.
                                    command.CommandText = "ALTER TABLE Ponude ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Prolazna") Then
                                    ' Offers get Prolazna 0 like invoices.
                                    command.CommandText = "ALTER TABLE Ponude ADD Prolazna INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()

                                End If
                                If Not drr(i)(1).ToString().Contains("Izradio") Then
                                    ' Izradio starts NULL.
                                    command.CommandText = "ALTER TABLE Ponude ADD Izradio TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("BrojDodatno") Then
                                    ' BrojDodatno starts NULL.
                                    command.CommandText = "ALTER TABLE Ponude ADD BrojDodatno TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Komentar") Then
                                    ' Komentar starts NULL.
                                    command.CommandText = "ALTER TABLE Ponude ADD Komentar TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Existing offers get operator -1.
                                    command.CommandText = "ALTER TABLE ""Ponude"" ADD COLUMN ""IDOperater"" INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IspisJezik") Then
                                    ' Print language 0 is given to every offer.
                                    command.CommandText = "ALTER TABLE ""Ponude"" ADD COLUMN ""IspisJezik"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDValuta") Then
                                    ' As on the other document headers, IDValuta starts NULL while
                                    ' Jedinica and Tecaj start at 1.
                                    command.CommandText = "ALTER TABLE ""Ponude"" ADD  ""IDValuta"" INTEGER"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""Ponude"" ADD COLUMN ""Jedinica"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""Ponude"" ADD COLUMN ""Tecaj"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Kvacica") Then
                                    ' Offers get the check mark column starting at 0.
                                    command.CommandText = "ALTER TABLE ""Ponude"" ADD  ""Kvacica"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Model") Then
                                    ' Only Model is checked, so an offer table that has Model but
                                    ' not PozivBroj gets nothing here.
                                    command.CommandText = "ALTER TABLE Ponude ADD ""Model"" TEXT"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE Ponude ADD ""PozivBroj"" TEXT"
                                    command.ExecuteNonQuery()
                                End If


                            Case "FaktureMalo"
                                If Not drr(i)(1).ToString().Contains("MailCheck") Then
                                    ' The retail invoice branch repeats the invoice columns one by
                                    ' one, each under its own check.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD MailCheck DATETIME"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDFiskalizacija") Then
                                    ' IDFiskalizacija starts NULL.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD IDFiskalizacija INTEGER"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("StornoREF") Then
                                    ' StornoREF starts NULL. The second pass of the reverse-link
                                    ' UPDATE at the end applies to this table.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD StornoREF INTEGER"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' The retail invoice discount defaults to 0.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Prolazna") Then
                                    ' Prolazna defaults to 0.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD Prolazna INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("Model") Then
                                    ' Model and PozivBroj are added as a pair under the Model
                                    ' check.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD ""Model"" TEXT"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD ""PozivBroj"" TEXT"
                                    command.ExecuteNonQuery()

                                End If

                                If Not drr(i)(1).ToString().Contains("Izradio") Then
                                    ' Izradio starts NULL.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD Izradio TEXT"
                                    command.ExecuteNonQuery()

                                End If

                                If Not drr(i)(1).ToString().Contains("DatumOtpreme") Then
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD DatumOtpreme DATETIME"
                                    command.ExecuteNonQuery()
                                    ' Retail invoices also get DatumOtpreme copied from Datum
                                    ' when the column is new.
                                    command.CommandText = "UPDATE FaktureMalo SET DatumOtpreme = Datum"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Placeno") Then
                                    ' Existing retail invoices start as unpaid. They enter
                                    ' FaktureMaloPlacanje only if Placeno is 1 when that table is
                                    ' created.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD Placeno INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' PlacenoDatum starts NULL.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD PlacenoDatum DATETIME"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("BrojDodatno") Then
                                    ' BrojDodatno starts NULL.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD BrojDodatno TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Komentar") Then
                                    ' Komentar starts NULL.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD Komentar TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Existing retail invoices get operator -1.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD IDOperater INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("IDNacPlac") Then
                                    ' Payment method 0 is given by default.
                                    command.CommandText = "ALTER TABLE FaktureMalo ADD IDNacPlac INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IspisJezik") Then
                                    ' Print language 0 is given to every retail invoice.
                                    command.CommandText = "ALTER TABLE ""FaktureMalo"" ADD COLUMN ""IspisJezik"" INTEGER NOT NULL  DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDValuta") Then
                                    ' IDValuta starts NULL, and Jedinica and Tecaj start at 1. A
                                    ' later reset turns any 0 in those two back into 1 on every
                                    ' run.
                                    command.CommandText = "ALTER TABLE ""FaktureMalo"" ADD  ""IDValuta"" INTEGER"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""FaktureMalo"" ADD COLUMN ""Jedinica"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE ""FaktureMalo"" ADD COLUMN ""Tecaj"" DECIMAL NOT NULL  DEFAULT 1"
                                    command.ExecuteNonQuery()
                                End If

                            Case "Usluge"
                                If Not drr(i)(1).ToString().Contains("Kataloski") Then
                                    ' Kataloski starts NULL on existing services.
                                    command.CommandText = "ALTER TABLE ""Usluge"" ADD  ""Kataloski"" TEXT"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Dodatno") Then
                                    ' Dodatno is the text the DodatniTekst backfill copies for
                                    ' service lines (artikal = 0). Services that lack it before
                                    ' the backfill give NULL.
                                    command.CommandText = "ALTER TABLE Usluge ADD Dodatno TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDFond") Then
                                    ' IDFond starts NULL and is set only when Fondovi is created
                                    ' in the same run.
                                    command.CommandText = "ALTER TABLE ""Usluge"" ADD  ""IDFond"" INTEGER"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("MaloprodajnaCijena") Then
                                    ' The DEFAULT 0 is replaced by the copy from Cijena just
                                    ' below.
                                    command.CommandText = "ALTER TABLE ""Usluge"" ADD  ""MaloprodajnaCijena"" DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' Services start with MaloprodajnaCijena equal to Cijena.
                                    command.CommandText = "UPDATE Usluge SET MaloprodajnaCijena=Cijena"
                                    command.ExecuteNonQuery()
                                End If

                            Case "UFaktureArtikli"
                                If Not drr(i)(1).ToString().Contains("artikal") Then
                                    ' Existing incoming-invoice lines are marked artikal = 1
                                    ' by the default. The relink below and the IDDobavljac
                                    ' backfill filter on that value.
                                    command.CommandText = "ALTER TABLE UFaktureArtikli ADD artikal INTEGER DEFAULT 1"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IDSkladiste") Then
                                    ' IDSkladiste starts NULL on existing incoming invoice lines.
                                    command.CommandText = "ALTER TABLE UFaktureArtikli ADD IDSkladiste INTEGER"
                                    command.ExecuteNonQuery()
                                End If


                                ' The three purchase-tax columns are added together, so
                                ' checking the last one stands for all three.
                                If Not drr(i)(1).ToString().Contains("PorezStopaNabava") Then
                                    ' TBPNabava, PorezNabava and PorezStopaNabava are added with
                                    ' no defaults, so all three start NULL.
                                    command.CommandText = "ALTER TABLE UFaktureArtikli ADD TBPNabava INTEGER"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE UFaktureArtikli ADD PorezNabava DECIMAL"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE UFaktureArtikli ADD PorezStopaNabava DECIMAL"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' The incoming-line discount pair is added under the single
                                    ' Skonto check.
                                    command.CommandText = "ALTER TABLE UFaktureArtikli ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE UFaktureArtikli ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If


                                If Not drr(i)(1).ToString().Contains("MaloprodajnaCijena") Then
                                    ' The 0 default is replaced on every row by the copy from
                                    ' ProdCijena below.
                                    command.CommandText = "ALTER TABLE UFaktureArtikli ADD MaloprodajnaCijena DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' Incoming-invoice lines copy ProdCijena into the new
                                    ' retail-price column.
                                    command.CommandText = "UPDATE UFaktureArtikli SET MaloprodajnaCijena = ProdCijena"
                                    command.ExecuteNonQuery()
                                End If
                            Case "mail_adrese"
                                ' mail_adrese has no added columns.
                                PostojeMailAdrese = True
                            Case "mail_poruke"
                                ' mail_poruke has no added columns.
                                PostojeMailPoruke = True

                            Case "PovratKupcima"
                                If Not drr(i)(1).ToString().Contains("Temelj") Then
                                    ' Temelj defaults to 0 for every existing customer return.
                                    command.CommandText = "ALTER TABLE PovratKupcima ADD Temelj INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("IDOperater") Then
                                    ' Customer returns get operator -1.
                                    command.CommandText = "ALTER TABLE PovratKupcima ADD IDOperater INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                End If

                                ' The six return-total columns are added together and are
                                ' detected by Posto alone.
                                If Not drr(i)(1).ToString().Contains("Posto") Then
                                    ' All six columns start at 0, except IDPorez, which starts at
                                    ' -1. None of them are recalculated from the return lines
                                    ' here.
                                    command.CommandText = "ALTER TABLE PovratKupcima ADD Posto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE PovratKupcima ADD Ukupno DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE PovratKupcima ADD Porez DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE PovratKupcima ADD Sveukupno DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE PovratKupcima ADD IDPorez INTEGER DEFAULT -1"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE PovratKupcima ADD RacunUkupno DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If

                            Case "Partneri"
                                If Not drr(i)(1).ToString().Contains("PorezniBroj") Then
                                    ' The Partneri columns are all nullable text or integer
                                    ' columns, checked one by one.
                                    command.CommandText = "ALTER TABLE Partneri ADD PorezniBroj TEXT"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("Drzava") Then
                                    ' Drzava starts NULL for existing partners.
                                    command.CommandText = "ALTER TABLE Partneri ADD Drzava TEXT"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("OIB") Then
                                    ' OIB starts NULL.
                                    command.CommandText = "ALTER TABLE Partneri ADD OIB TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("Dodatno") Then
                                    ' Dodatno starts NULL.
                                    command.CommandText = "ALTER TABLE Partneri ADD Dodatno TEXT"
                                    command.ExecuteNonQuery()
                                End If
                                If Not drr(i)(1).ToString().Contains("WebAdresa") Then
                                    ' WebAdresa starts NULL.
                                    command.CommandText = "ALTER TABLE Partneri ADD WebAdresa TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("IBAN") Then
                                    ' IBAN starts NULL. Partneri has its own IBAN column, apart
                                    ' from the one on Zirac.
                                    command.CommandText = "ALTER TABLE Partneri ADD IBAN TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("SWIFT") Then
                                    ' SWIFT starts NULL.
                                    command.CommandText = "ALTER TABLE Partneri ADD SWIFT TEXT"
                                    command.ExecuteNonQuery()
                                End If

                                If Not drr(i)(1).ToString().Contains("OdgodaPlacanja") Then
                                    ' Every existing partner gets a payment delay of 0 days.
                                    command.CommandText = "ALTER TABLE Partneri ADD OdgodaPlacanja INTEGER DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If


                            Case "DostavnicaArtikli"

                                If Not drr(i)(1).ToString().Contains("DodatniTekst") Then
                                    ' DostavnicaArtikli also stands for DostavnicaMaloArtikli in
                                    ' this check. Both get DodatniTekst, and the separate
                                    ' Dostavnica backfill flag below is set.
                                    command.CommandText = "ALTER TABLE DostavnicaArtikli ADD ""DodatniTekst"" TEXT"
                                    command.ExecuteNonQuery()
                                    ' DostavnicaMaloArtikli is changed under the
                                    ' DostavnicaArtikli check, on the assumption that both
                                    ' line tables are at the same stage. It has no branch of
                                    ' its own in this loop.
                                    command.CommandText = "ALTER TABLE DostavnicaMaloArtikli ADD ""DodatniTekst"" TEXT"
                                    command.ExecuteNonQuery()
                                    DodanDostavnicaArtikliDodatniTekst = True
                                End If
                                If Not drr(i)(1).ToString().Contains("Skonto") Then
                                    ' The discount pair check on the wholesale line table also
                                    ' decides the same two columns on the retail line table.
                                    command.CommandText = "ALTER TABLE DostavnicaArtikli ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE DostavnicaArtikli ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    ' The retail delivery-note lines get both discount columns
                                    ' along with the wholesale ones.
                                    command.CommandText = "ALTER TABLE DostavnicaMaloArtikli ADD Skonto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                    command.CommandText = "ALTER TABLE DostavnicaMaloArtikli ADD SkontoPosto DECIMAL DEFAULT 0"
                                    command.ExecuteNonQuery()
                                End If
                            Case "NarudzbenicaArtikli"
                                If Not drr(i)(1).ToString().Contains("Mjera") Then
                                    ' Mjera is added as TEXT on order lines, while the delivery
                                    ' note line tables created after the loop use INTEGER for
                                    ' Mjera.
                                    command.CommandText = "ALTER TABLE NarudzbenicaArtikli ADD ""Mjera"" TEXT"
                                    command.ExecuteNonQuery()
                                End If
                            Case "Inventura"
                                ' Both old inventory tables are dropped in one batch. If
                                ' InventuraArtikli is not there, the second DROP raises and
                                ' the run ends in the Catch.
                                command.CommandText = "DROP TABLE Inventura; DROP TABLE InventuraArtikli"
                                ' Both statements run in one call. The first removes Inventura and
                                ' the second InventuraArtikli.
                                command.ExecuteNonQuery()

                            Case "Inventure"
                                ' When this flag stays False, the block after the loop creates
                                ' Inventure and InventureArtikli. InventureArtikli is then read by
                                ' the ArtikalDnevnikNovi view.
                                PostojeInventure = True
                        End Select
                    Next




                    If PostojiFIFOLIFO = False Then

                        ' The IF NOT EXISTS form means this block cannot fail on a table whose
                        ' name differs only in case from the Case label.
                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS  ""main"".""ArtikliFIFOLIFO"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDArtikal"" INTEGER NOT NULL , ""IDDokument"" INTEGER NOT NULL , ""VrstaDokument"" INTEGER NOT NULL , ""Datum"" DATETIME NOT NULL , ""Kolicina"" DECIMAL NOT NULL ,""Stanje"" DECIMAL NOT NULL , ""NabCijenaFIFO"" DECIMAL NOT NULL, ""NabCijenaLIFO"" DECIMAL NOT NULL )"
                        command.ExecuteNonQuery()
                    End If

                    ' The flag is True when any one of the three fiscal tables exists. All
                    ' three use IF NOT EXISTS, so this block is safe to run even if only some
                    ' of them are present.
                    If PostojiFiskalizacija = False Then

                        ' FiskalizacijaRacuni links to a document through IDRacun and VrstaRacun,
                        ' and stores the fiscal reply fields.
                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS ""main"".""FiskalizacijaRacuni"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDRacun"" INTEGER NOT NULL , ""VrstaRacun"" INTEGER NOT NULL ,""BrojRacun"" INTEGER NOT NULL  , ""DatumRacun"" DATETIME NOT NULL, ""OIBOperater"" TEXT NOT NULL, ""PoslovnaJedinica"" TEXT  , ""NaplatniUredjaj"" TEXT  , ""NaknadnaDostava"" TEXT NOT NULL , ""JIR"" TEXT , ""ZK"" TEXT , ""OdgovorPorezna"" TEXT  , ""DatumOdgovor"" DATETIME  )"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS ""main"".""FiskalizacijaPrijave"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL, ""Postavke"" TEXT NOT NULL, DatumPrijave DATETIME NOT NULL, DatumOdjave DATETIME, Demo INT DEFAULT 0)"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS ""main"".""FiskalizacijaPoslovneJedinicePrijave"" (""ID"" INTEGER PRIMARY KEY  NOT NULL  ,""IDPrijava"" INTEGER NOT NULL,""VrstaPoslovna"" INTEGER NOT NULL, ""PoslovnaOznaka"" TEXT NOT NULL, ""PoreznaOdgovor"" TEXT, DatumPrijave DATETIME NOT NULL, ""OznakaZatvaranja"" TEXT, DatumZatvaranje DATETIME , ""PoreznaOdgovorZatvaranje"" TEXT, Demo INT DEFAULT 0)"
                        command.ExecuteNonQuery()


                    End If

                    ' BlagajnaPrometi is created together with Blagajna and has no check of
                    ' its own. If Blagajna exists but BlagajnaPrometi does not, this block is
                    ' skipped.
                    If ImaBlagajna = False Then

                        ' Naziv is UNIQUE, so two cash registers cannot share a name. IDValuta is
                        ' NOT NULL with no default, so every insert must give a currency.
                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS ""main"".""Blagajna"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""Naziv"" TEXT NOT NULL  UNIQUE , ""DatumOtvoren"" DATETIME NOT NULL , ""PocetnoStanje"" DECIMAL NOT NULL  DEFAULT 0, ""Stanje"" DECIMAL DEFAULT 0, IDValuta INTEGER NOT NULL)"
                        command.ExecuteNonQuery()

                        ' Stavka and Konto are already part of this definition, so the
                        ' BlagajnaPrometi branch finds both on the next run.
                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS ""main"".""BlagajnaPrometi"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL  UNIQUE , ""IDBlagajna"" INTEGER NOT NULL , ""Broj"" INTEGER NOT NULL , ""Datum"" DATETIME NOT NULL , ""Iznos"" DECIMAL NOT NULL , ""Opis"" TEXT, ""Subjekt"" TEXT NOT NULL , ""Blagajnik"" TEXT, ""Vrsta"" INTEGER NOT NULL , ""Stavka"" TEXT , ""Konto"" TEXT)"
                        command.ExecuteNonQuery()

                    End If


                    If PostojePartneriPrivitci = False Then

                        ' ON DELETE CASCADE acts only on connections where SQLite foreign keys
                        ' are turned on.
                        command.CommandText = "CREATE TABLE [PartneriPrivitci] ([ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDPartner] INTEGER NOT NULL CONSTRAINT [rel_partner_privitak] REFERENCES [Partneri]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()
                    End If

                    ' The attachment and tax tables for advance invoices are created only with
                    ' AvansRacun itself.
                    If PostojeAvansRacun = False Then
                        ' AvansRacun is created with every column that its loop branch checks for,
                        ' so a new table passes all those checks on the next run.
                        command.CommandText = "CREATE TABLE IF NOT EXISTS ""AvansRacun"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDPonuda"" INTEGER NOT NULL , ""Datum"" DATETIME NOT NULL , ""Broj"" INTEGER NOT NULL , ""BrojDodatno"" TEXT,""Ukupno"" DECIMAL NOT NULL , ""Porez"" DECIMAL NOT NULL ,""Sveukupno"" DECIMAL NOT NULL ,""Jedinica"" DECIMAL NOT NULL DEFAULT (1),  ""Tecaj"" DECIMAL NOT NULL DEFAULT (1),  ""IDNacPlac"" INTEGER NOT NULL , ""IspisJezik"" INTEGER NOT NULL DEFAULT (0), ""IDValuta"" INTEGER, ""IDOperater"" INTEGER, ""Izradio"" TEXT, ""Model"" TEXT, ""PozivBroj"" TEXT, ""Komentar"" TEXT, ""Storno"" INTEGER NOT NULL  DEFAULT 0, ""StornoDatum"" DATETIME, ""StornoRazlog"" TEXT,""IDFaktura"" INTEGER, ""FakturaSustav"" INTEGER, IDFiskalizacija INTEGER, StornoREF INTEGER)"

                        command.ExecuteNonQuery()
                        ' Attachments point at AvansRacun with a cascading delete. It acts only
                        ' when foreign keys are on for the connection.
                        command.CommandText = "CREATE TABLE IF NOT EXISTS [AvansRacunPrivitci] ([ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDAvansRacun] INTEGER NOT NULL CONSTRAINT [rel_AvansRacun_privitak] REFERENCES [AvansRacun]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"

                        command.ExecuteNonQuery()
                        ' AvansRacunPorezi holds one row per tax on an advance invoice. IDAvans
                        ' has no declared foreign key.
                        command.CommandText = "CREATE TABLE IF NOT EXISTS ""AvansRacunPorezi"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDAvans"" INTEGER NOT NULL , ""IDPorez"" INTEGER NOT NULL , ""Stopa"" DECIMAL NOT NULL , ""Osnovica"" DECIMAL NOT NULL , ""Iznos"" DECIMAL NOT NULL )"

                        command.ExecuteNonQuery()
                    End If
                    ' The three price-list tables share one flag, taken from ArtikliCjenici.
                    If PostojeArtikliCjenici = False Then
                        ' The price-list tables have no key or unique constraint, so the same
                        ' article and partner pair can be stored more than once.
                        command.CommandText = "CREATE  TABLE IF NOT EXISTS  ""ArtikliCjenici"" (""IDArtikal"" INTEGER NOT NULL , ""IDPartner"" INTEGER NOT NULL , ""CijenaRabat"" DECIMAL NOT NULL , ""Vrsta"" INTEGER NOT NULL DEFAULT 0 )"
                        command.ExecuteNonQuery()

                        ' UslugeCjenici has the same shape for services.
                        command.CommandText = "CREATE  TABLE IF NOT EXISTS ""UslugeCjenici"" (""IDUsluga"" INTEGER NOT NULL , ""IDPartner"" INTEGER NOT NULL , ""CijenaRabat"" DECIMAL NOT NULL , ""Vrsta"" INTEGER NOT NULL DEFAULT 0 )"
                        command.ExecuteNonQuery()

                        ' NormativiPraviCjenici has the same shape for normatives.
                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS ""NormativiPraviCjenici"" (""IDNormativ"" INTEGER NOT NULL , ""IDPartner"" INTEGER NOT NULL , ""CijenaRabat"" DECIMAL NOT NULL , ""Vrsta"" INTEGER NOT NULL DEFAULT 0 )"
                        command.ExecuteNonQuery()

                    End If

                    If banke_izvodi_prometi_novi = False Then

                        ' The new statement-lines table is created with rbr NOT NULL DEFAULT 0,
                        ' which the loop branch checks for on later runs.
                        command.CommandText = "CREATE TABLE ""BankaIzvodiPrometiNovi"" (""ID"" INTEGER PRIMARY KEY  NOT NULL ,""IDIzvod"" INTEGER NOT NULL ,""OznakaTransakcije"" TEXT NOT NULL ,""PartnerRacun"" TEXT NOT NULL  DEFAULT ('') ,""PartnerNaziv"" TEXT NOT NULL  DEFAULT ('') ,""PartnerAdresa"" TEXT NOT NULL  DEFAULT ('') ,""PartnerSjediste"" TEXT NOT NULL  DEFAULT ('') ,""DatumValute"" DATETIME NOT NULL ,""DatumIzvrsenje"" DATETIME NOT NULL ,""Valuta"" TEXT,""IznosValuta"" DECIMAL,""Tecaj"" DECIMAL,""Iznos"" DECIMAL NOT NULL ,""PozivPlatitelj"" TEXT,""PozivPrimatelj"" TEXT,""SifraNamjene"" TEXT,""Opis"" TEXT,""FINAIdent"" TEXT,""BankaIdent"" TEXT NOT NULL , ""rbr"" INTEGER NOT NULL  DEFAULT 0)"
                        command.ExecuteNonQuery()

                        ' The link table uses the transaction ID as its own primary key, so each
                        ' transaction has at most one link row. Every link field defaults to -1.
                        command.CommandText = "CREATE TABLE [BankaIzvodiPrometVezeNovi] ([ID] INTEGER NOT NULL PRIMARY KEY CONSTRAINT [FK_BankaIzvodiPrometiNovi_Veze] REFERENCES [BankaIzvodiPrometiNovi]([ID]) ON DELETE CASCADE, [VrstaDokumenta] INTEGER NOT NULL DEFAULT (-1), [IDDokument] INTEGER NOT NULL DEFAULT (-1), [IDRacunPlacanje] INTEGER NOT NULL DEFAULT (-1), [IDZiracPromet] INTEGER NOT NULL DEFAULT (-1))"
                        command.ExecuteNonQuery()


                        ' The view maps OznakaTransakcije '10' to Isplata and '20' to Uplata;
                        ' any other code leaves both NULL. VrstaDokumenta 0, 1, 4 and 5 pick
                        ' Fakture, FaktureMalo, Ponude and UFakture. Other values, and
                        ' transactions without a link row, give NULL document data.
                        ' BrojDodatnoDokument has no branch for 5.
                        command.CommandText = "CREATE  VIEW [banke_izvodi_prometi_novi] AS  select T1.ID, IDZiracPromet, PartnerRacun, PartnerNaziv, PozivPrimatelj, PozivPlatitelj, Opis, CASE OznakaTransakcije WHEN '10' THEN Iznos ELSE NULL END AS Isplata, CASE OznakaTransakcije WHEN '20' THEN Iznos ELSE NULL END AS Uplata, DatumValute, rbr, IDDokument, VrstaDokumenta, CASE WHEN VrstaDokumenta = 0 THEN (SELECT Datum FROM Fakture WHERE ID = IDDokument) WHEN VrstaDokumenta = 1 THEN (SELECT Datum FROM FaktureMalo WHERE ID = IDDokument) WHEN VrstaDokumenta = 4 THEN (SELECT Datum FROM Ponude WHERE ID = IDDokument) WHEN VrstaDokumenta = 5 THEN (SELECT Datum FROM UFakture WHERE ID = IDDokument) ELSE NULL END AS DatumDokument,CASE WHEN VrstaDokumenta = 0 THEN (SELECT Broj FROM Fakture WHERE ID = IDDokument) WHEN VrstaDokumenta = 1 THEN (SELECT Broj FROM FaktureMalo WHERE ID = IDDokument) WHEN VrstaDokumenta = 4 THEN (SELECT Broj FROM Ponude WHERE ID = IDDokument) WHEN VrstaDokumenta = 5 THEN (SELECT Broj FROM UFakture WHERE ID = IDDokument) ELSE NULL END AS BrojDokument, CASE WHEN VrstaDokumenta = 0 THEN (SELECT BrojDodatno FROM Fakture WHERE ID = IDDokument) WHEN VrstaDokumenta = 1 THEN (SELECT BrojDodatno FROM FaktureMalo WHERE ID = IDDokument) WHEN VrstaDokumenta = 4 THEN (SELECT BrojDodatno FROM Ponude WHERE ID = IDDokument) ELSE NULL END AS BrojDodatnoDokument, IDIzvod from BankaIzvodiPrometiNovi T1 LEFT OUTER JOIN BankaIzvodiPrometVezeNovi T2 ON T1.ID = T2.ID"
                        ' This first CREATE of the view has no DROP before it, because the table
                        ' it reads from was only just created.
                        command.ExecuteNonQuery()
                    Else

                        ' The view is dropped and recreated on every run so existing databases
                        ' always get the current definition. The Catch only covers the case
                        ' where the view does not exist yet.
                        Try
                            command.CommandText = "DROP VIEW [banke_izvodi_prometi_novi]"
                            ' Any error from the DROP is ignored, so a missing view does not stop
                            ' the upgrade.
                            command.ExecuteNonQuery()
                        Catch ex As Exception

                        End Try


                        command.CommandText = "CREATE  VIEW [banke_izvodi_prometi_novi] AS  select T1.ID, IDZiracPromet, PartnerRacun, PartnerNaziv, PozivPrimatelj, PozivPlatitelj, Opis, CASE OznakaTransakcije WHEN '10' THEN Iznos ELSE NULL END AS Isplata, CASE OznakaTransakcije WHEN '20' THEN Iznos ELSE NULL END AS Uplata, DatumValute, rbr, IDDokument, VrstaDokumenta, CASE WHEN VrstaDokumenta = 0 THEN (SELECT Datum FROM Fakture WHERE ID = IDDokument) WHEN VrstaDokumenta = 1 THEN (SELECT Datum FROM FaktureMalo WHERE ID = IDDokument) WHEN VrstaDokumenta = 4 THEN (SELECT Datum FROM Ponude WHERE ID = IDDokument) WHEN VrstaDokumenta = 5 THEN (SELECT Datum FROM UFakture WHERE ID = IDDokument) ELSE NULL END AS DatumDokument,CASE WHEN VrstaDokumenta = 0 THEN (SELECT Broj FROM Fakture WHERE ID = IDDokument) WHEN VrstaDokumenta = 1 THEN (SELECT Broj FROM FaktureMalo WHERE ID = IDDokument) WHEN VrstaDokumenta = 4 THEN (SELECT Broj FROM Ponude WHERE ID = IDDokument) WHEN VrstaDokumenta = 5 THEN (SELECT Broj FROM UFakture WHERE ID = IDDokument) ELSE NULL END AS BrojDokument, CASE WHEN VrstaDokumenta = 0 THEN (SELECT BrojDodatno FROM Fakture WHERE ID = IDDokument) WHEN VrstaDokumenta = 1 THEN (SELECT BrojDodatno FROM FaktureMalo WHERE ID = IDDokument) WHEN VrstaDokumenta = 4 THEN (SELECT BrojDodatno FROM Ponude WHERE ID = IDDokument) ELSE NULL END AS BrojDodatnoDokument, IDIzvod from BankaIzvodiPrometiNovi T1 LEFT OUTER JOIN BankaIzvodiPrometVezeNovi T2 ON T1.ID = T2.ID"
                        ' The text must stay the same as the CREATE in the other branch. Otherwise
                        ' databases would get a different view depending on when their table was
                        ' created.
                        command.ExecuteNonQuery()

                    End If


                    ' The flag is True if any one of the nine attachment tables listed in the
                    ' loop exists. All ten tables here, including
                    ' DostavnicaDobavljacaPrivitci, are created only on a database that has
                    ' none of them.
                    If PostojePrivitci = False Then

                        ' These CREATEs have no IF NOT EXISTS. If one attachment table exists
                        ' under a name the Case labels miss, the block fails at that table.
                        command.CommandText = "CREATE TABLE [DostavnicaMaloPrivitci] ( [ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDDostavnica] INTEGER NOT NULL CONSTRAINT [rel_dostavnicamalo_privitak] REFERENCES [DostavniceMalo]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE TABLE [DostavnicaPrivitci] ([ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDDostavnica] INTEGER NOT NULL CONSTRAINT [rel_dostavnica_privitak] REFERENCES [Dostavnice]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE TABLE [FaktureMaloPrivitci] ( [ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDFaktura] INTEGER NOT NULL CONSTRAINT [rel_fakturamalo_privitak] REFERENCES [FaktureMalo]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE TABLE [FakturePrivitci] ([ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDFaktura] INTEGER NOT NULL CONSTRAINT [rel_faktura_privitak] REFERENCES [Fakture]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                        ' The foreign key column here is named IDNaruzbenica.
                        command.CommandText = "CREATE TABLE [NarudzbenicaPrivitci] ([ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDNaruzbenica] INTEGER NOT NULL CONSTRAINT [rel_narudzbenica_privitak] REFERENCES [Narudzbenica]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE TABLE [PonudePrivitci] ([ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDPonuda] INTEGER NOT NULL CONSTRAINT [rel_ponude_privitak] REFERENCES [Ponude]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE TABLE [PovratDobavljacimaPrivitci] ([ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDPovrat] INTEGER NOT NULL CONSTRAINT [rel_povratdobavljaci_privitak] REFERENCES [PovratDobavljacima]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE TABLE [PovratKupcimaPrivitci] ([ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDPovrat] INTEGER NOT NULL CONSTRAINT [rel_povratkupci_privitak] REFERENCES [PovratKupcima]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                        ' This definition already uses IDUFaktura, so the rename-and-copy in the
                        ' loop never runs on a table created here.
                        command.CommandText = "CREATE TABLE [UFakturePrivitci] ([ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDUFaktura] INTEGER NOT NULL CONSTRAINT [rel_ufakture_privitak] REFERENCES [UFakture]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                        ' DostavnicaDobavljacaPrivitci has no Case label, so its own presence
                        ' never sets the shared flag.
                        command.CommandText = "CREATE TABLE [DostavnicaDobavljacaPrivitci] ([ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDDostavnica] INTEGER NOT NULL CONSTRAINT [rel_dostavnicadobavljaca_privitak] REFERENCES [DostavniceDobavljaca]([ID]) ON DELETE CASCADE, [FileName] TEXT NOT NULL, [File] TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                    End If


                    ' Only FakturaArtikliProlazni sets this flag. The retail and offer
                    ' pass-through tables are created only together with it.
                    If PostojeFakturaArtikliProlazni = False Then

                        ' Each pass-through line references its document with a cascading delete,
                        ' which takes effect only where SQLite foreign keys are on. The rbr column
                        ' stores line order.
                        command.CommandText = "CREATE TABLE [FakturaArtikliProlazni] (  [ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT,  [IDFaktura] INTEGER NOT NULL CONSTRAINT [Faktura_ProlazniArtikli] REFERENCES [Fakture]([ID]) ON DELETE CASCADE,   [Naziv] TEXT,   [DodatniTekst] TEXT,   [NabCijena] DECIMAL,   [Rabat] DECIMAL,   [RabatPosto] DECIMAL,   [Kolicina] DECIMAL,   [Cijena] DECIMAL,   [Mjera] TEXT, [Skonto] DECIMAL,   [SkontoPosto] DECIMAL,    [TBP] INTEGER,   [PorezStopa] DECIMAL,   [PorezIznos] DECIMAL,   [Ukupno] DECIMAL,   [NazivIno] TEXT,   [DodatniTekstIno] TEXT,   [rbr] INTEGER)"
                        command.ExecuteNonQuery()

                        ' The retail pass-through lines point at FaktureMalo with the same column
                        ' set.
                        command.CommandText = "CREATE TABLE [FakturaArtikliMaloProlazni] ( [ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT, [IDFaktura] INTEGER NOT NULL CONSTRAINT [FakturaMalo_ProlazniArtikli] REFERENCES [FaktureMalo]([ID]) ON DELETE CASCADE, [Naziv] TEXT, [DodatniTekst] TEXT,  [NabCijena] DECIMAL,  [Rabat] DECIMAL,  [RabatPosto] DECIMAL,  [Kolicina] DECIMAL,  [Cijena] DECIMAL,  [Mjera] TEXT, [Skonto] DECIMAL,   [SkontoPosto] DECIMAL,   [TBP] INTEGER,  [PorezStopa] DECIMAL,  [PorezIznos] DECIMAL,  [Ukupno] DECIMAL,   [NazivIno] TEXT,   [DodatniTekstIno] TEXT,  [rbr] INTEGER)"
                        command.ExecuteNonQuery()

                        ' Offer pass-through lines point at Ponude through IDPonuda.
                        command.CommandText = "CREATE TABLE [PonudaArtikliProlazni] (  [ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT,   [IDPonuda] INTEGER NOT NULL CONSTRAINT [Ponude_ProlazniArtikli] REFERENCES [Ponude]([ID]) ON DELETE CASCADE,   [Naziv] TEXT,  [DodatniTekst] TEXT,   [NabCijena] DECIMAL,   [Rabat] DECIMAL,   [RabatPosto] DECIMAL,   [Kolicina] DECIMAL,   [Cijena] DECIMAL,   [Mjera] TEXT, [Skonto] DECIMAL,   [SkontoPosto] DECIMAL,   [TBP] INTEGER,   [PorezStopa] DECIMAL,   [PorezIznos] DECIMAL,   [Ukupno] DECIMAL,   [NazivIno] TEXT,   [DodatniTekstIno] TEXT,  [rbr] INTEGER)"
                        command.ExecuteNonQuery()

                    End If

                    If PostojePredlosciKomentari = False Then

                        ' A comment template has a name and its text, both required.
                        command.CommandText = "CREATE  TABLE PredlosciKomentari (ID INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , Naziv TEXT NOT NULL , Predlozak TEXT NOT NULL )"
                        command.ExecuteNonQuery()

                    End If
                    If PostojeInventure = False Then

                        ' Zakljucena 0 means an inventory is open. The totals start at 0, except
                        ' the two difference columns, which start NULL.
                        command.CommandText = "CREATE TABLE [Inventure] (  [ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT,   [Broj] INTEGER NOT NULL,   [Datum] DATETIME NOT NULL,   [Zakljucena] INTEGER NOT NULL DEFAULT (0), [NabavnaVrijednost] DECIMAL NOT NULL DEFAULT (0),   [ProdajnaVrijednost] DECIMAL NOT NULL DEFAULT (0),    [NabavnaRazlika] DECIMAL ,   [ProdajnaRazlika] DECIMAL ,    [BrojArtikala] INTEGER NOT NULL DEFAULT (0), Komentar TEXT)"
                        command.ExecuteNonQuery()

                        ' ON DELETE RESTRICT on IDArtikal blocks deleting an article that appears
                        ' in an inventory, when foreign keys are on.
                        command.CommandText = "CREATE TABLE [InventureArtikli] (  [ID] INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT,   [IDInventure] INTEGER NOT NULL CONSTRAINT [fkk_inventure] REFERENCES [Inventure]([ID]) ON DELETE CASCADE,   [IDArtikal] INTEGER  CONSTRAINT [fkk_inventure_artikli] REFERENCES [Artikli]([ID]) ON DELETE RESTRICT,   [KolicinaStara] DECIMAL NOT NULL,   [KolicinaNova] DECIMAL,   [NabCijena] DECIMAL NOT NULL,   [ProdCijena] DECIMAL NOT NULL,   [rbr] INTEGER NOT NULL)"
                        command.ExecuteNonQuery()

                    End If
                    If PostojeBankaIzvodi = False Then

                        ' Each statement belongs to a bank account in Zirac and is removed with it
                        ' under the cascade.
                        command.CommandText = "CREATE TABLE [BankaIzvodi] ([ID] INTEGER NOT NULL PRIMARY KEY, [IDZirac] INTEGER NOT NULL CONSTRAINT [IZVODI_ZIRAC] REFERENCES [Zirac]([ID]) ON DELETE CASCADE, [RedniBroj] INTEGER NOT NULL, [DatumUnosa] DATETIME NOT NULL, [DatumIzvadka] DATETIME NOT NULL, [BrojRacun] TEXT NOT NULL, [PocetnoStanje] DECIMAL NOT NULL, [ZavrsnoStanje] DECIMAL NOT NULL, [UkupnoUplata] DECIMAL NOT NULL, [UkupnoIsplata] DECIMAL NOT NULL)"
                        command.ExecuteNonQuery()
                        ' This index is created without the sProvjera check because the table was
                        ' just created. No index check later uses this name.
                        command.CommandText = "CREATE INDEX [BI_RedniBroj] ON [BankaIzvodi] ([RedniBroj] ASC)"
                        command.ExecuteNonQuery()

                        ' SQLite does not enforce the lengths in TEXT(n) or DECIMAL(0, 2). They
                        ' are kept only as part of the declared type.
                        command.CommandText = "CREATE TABLE [BankaIzvodiPrometi] ( [ID] INTEGER NOT NULL PRIMARY KEY,  [IDIzvod] INTEGER NOT NULL CONSTRAINT [PROMETI_IZVODI] REFERENCES [BankaIzvodi]([ID]) ON DELETE CASCADE,  [OznakaTransakcije] TEXT(2) NOT NULL,  [PartnerRacun] TEXT(18) NOT NULL, [PartnerNaziv] TEXT(35) NOT NULL,  [Iznos] DECIMAL(0, 2) NOT NULL,  [BrojZaduzenje] TEXT(24) NOT NULL,  [BrojOdobrenje] TEXT(24) NOT NULL,  [Opis] TEXT(36) NOT NULL,  [Referenca] TEXT(32) NOT NULL, [DatumValute] DATETIME NOT NULL, [rbr] INTEGER NOT NULL)"
                        command.ExecuteNonQuery()
                        ' The rbr index is created together with its table, not through the index
                        ' checks.
                        command.CommandText = "CREATE INDEX [BIP_rbr] ON [BankaIzvodiPrometi] ([rbr] ASC)"
                        command.ExecuteNonQuery()

                        ' Unlike the newer link table, IDZiracPromet has no default here, so every
                        ' insert must supply it.
                        command.CommandText = "CREATE TABLE [BankaIzvodiPrometVeze] ([ID] INTEGER NOT NULL PRIMARY KEY CONSTRAINT [FK_BankaIzvodiPrometi_Veze] REFERENCES [BankaIzvodiPrometi]([ID]) ON DELETE CASCADE, [VrstaDokumenta] INTEGER NOT NULL DEFAULT (-1), [IDDokument] INTEGER NOT NULL DEFAULT (-1), [IDRacunPlacanje] INTEGER NOT NULL DEFAULT (-1), [IDZiracPromet] INTEGER NOT NULL)"
                        command.ExecuteNonQuery()

                        ' The old view has no BrojDodatnoDokument column. It has BrojZaduzenje and
                        ' BrojOdobrenje in place of the two reference fields.
                        command.CommandText = "CREATE  VIEW [banke_izvodi_prometi] AS  select T1.ID, IDZiracPromet, PartnerRacun, PartnerNaziv, BrojZaduzenje, BrojOdobrenje, Opis, CASE OznakaTransakcije WHEN '10' THEN Iznos ELSE NULL END AS Isplata, CASE OznakaTransakcije WHEN '20' THEN Iznos ELSE NULL END AS Uplata, DatumValute, rbr, IDDokument, VrstaDokumenta, CASE WHEN VrstaDokumenta = 0 THEN (SELECT Datum FROM Fakture WHERE ID = IDDokument) WHEN VrstaDokumenta = 1 THEN (SELECT Datum FROM FaktureMalo WHERE ID = IDDokument) WHEN VrstaDokumenta = 4 THEN (SELECT Datum FROM Ponude WHERE ID = IDDokument) WHEN VrstaDokumenta = 5 THEN (SELECT Datum FROM UFakture WHERE ID = IDDokument) ELSE NULL END AS DatumDokument, CASE WHEN VrstaDokumenta = 0 THEN (SELECT Broj FROM Fakture WHERE ID = IDDokument) WHEN VrstaDokumenta = 1 THEN (SELECT Broj FROM FaktureMalo WHERE ID = IDDokument) WHEN VrstaDokumenta = 4 THEN (SELECT Broj FROM Ponude WHERE ID = IDDokument) WHEN VrstaDokumenta = 5 THEN (SELECT Broj FROM UFakture WHERE ID = IDDokument) ELSE NULL END AS BrojDokument, IDIzvod from BankaIzvodiPrometi T1 LEFT OUTER JOIN BankaIzvodiPrometVeze T2 ON T1.ID = T2.ID"
                        command.ExecuteNonQuery()

                    Else
                        ' The old-format view is also rebuilt on every run, so its text here
                        ' is the one that takes effect.
                        Try
                            command.CommandText = "DROP VIEW [banke_izvodi_prometi]"
                            ' A missing view raises here and is ignored, so the CREATE below runs
                            ' in either case.
                            command.ExecuteNonQuery()
                        Catch ex As Exception

                        End Try
                        command.CommandText = "CREATE  VIEW [banke_izvodi_prometi] AS  select T1.ID, IDZiracPromet, PartnerRacun, PartnerNaziv, BrojZaduzenje, BrojOdobrenje, Opis, CASE OznakaTransakcije WHEN '10' THEN Iznos ELSE NULL END AS Isplata, CASE OznakaTransakcije WHEN '20' THEN Iznos ELSE NULL END AS Uplata, DatumValute, rbr, IDDokument, VrstaDokumenta, CASE WHEN VrstaDokumenta = 0 THEN (SELECT Datum FROM Fakture WHERE ID = IDDokument) WHEN VrstaDokumenta = 1 THEN (SELECT Datum FROM FaktureMalo WHERE ID = IDDokument) WHEN VrstaDokumenta = 4 THEN (SELECT Datum FROM Ponude WHERE ID = IDDokument) WHEN VrstaDokumenta = 5 THEN (SELECT Datum FROM UFakture WHERE ID = IDDokument) ELSE NULL END AS DatumDokument, CASE WHEN VrstaDokumenta = 0 THEN (SELECT Broj FROM Fakture WHERE ID = IDDokument) WHEN VrstaDokumenta = 1 THEN (SELECT Broj FROM FaktureMalo WHERE ID = IDDokument) WHEN VrstaDokumenta = 4 THEN (SELECT Broj FROM Ponude WHERE ID = IDDokument) WHEN VrstaDokumenta = 5 THEN (SELECT Broj FROM UFakture WHERE ID = IDDokument) ELSE NULL END AS BrojDokument, IDIzvod from BankaIzvodiPrometi T1 LEFT OUTER JOIN BankaIzvodiPrometVeze T2 ON T1.ID = T2.ID"
                        command.ExecuteNonQuery()
                    End If

                    ' The ArtikliSlike flag decides for all four image tables and their
                    ' indexes.
                    If ArtikliSlikePostoje = False Then

                        ' ArtikliSlike has no key of its own, so an article can have several image
                        ' rows. The index on IDArtikal is made right after the table.
                        command.CommandText = "CREATE TABLE [ArtikliSlike] ([IDArtikal] INTEGER NOT NULL CONSTRAINT [SLIKE_ARTIKLI] REFERENCES [Artikli]([ID]) ON DELETE CASCADE,[SlikaFile] TEXT NOT NULL DEFAULT '')"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE INDEX [ArtikliSlike_IDArtikal] ON [ArtikliSlike] ([IDArtikal] ASC)"
                        command.ExecuteNonQuery()

                        ' Normative images point at NormativPravi, which may not exist yet at this
                        ' point in the run. SQLite does not check the target of REFERENCES when a
                        ' table is created.
                        command.CommandText = "CREATE TABLE [NormativPraviSlike] ([IDNormativ] INTEGER NOT NULL CONSTRAINT [SLIKE_NORMATIVPRAVI] REFERENCES [NormativPravi]([ID]) ON DELETE CASCADE,[SlikaFile] TEXT NOT  NULL DEFAULT '')"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE INDEX [NormativiPraviSlike_IDArtikal] ON [NormativPraviSlike] ([IDNormativ] ASC)"
                        command.ExecuteNonQuery()


                        ' Partner images follow the same shape.
                        command.CommandText = "CREATE TABLE [PartneriSlike] ([IDPartner] INTEGER NOT NULL CONSTRAINT [SLIKE_PARTNERI] REFERENCES [Partneri]([ID]) ON DELETE CASCADE,[SlikaFile] TEXT NOT  NULL DEFAULT '')"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE INDEX [PartneriSLike_IDPartner] ON [PartneriSlike] ([IDPartner] ASC)"
                        command.ExecuteNonQuery()

                        ' Service images follow the same shape.
                        command.CommandText = "CREATE TABLE [UslugeSlike] ([IDUsluga] INTEGER NOT NULL CONSTRAINT [SLIKE_USLUGE] REFERENCES [Usluge]([ID]) ON DELETE CASCADE,[SlikaFile] TEXT NOT  NULL DEFAULT '')"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE INDEX [UslugeSlike_IDUsluga] ON [UslugeSlike] ([IDUsluga] ASC)"
                        command.ExecuteNonQuery()

                    End If

                    ' Smjene is created only when Operateri is missing, together with it.
                    If PostojeOperateri = False Then
                        ' Operateri is created with OIB already present, so the Operateri branch
                        ' of the loop finds it on later runs.
                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS ""Operateri"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""Ime"" TEXT NOT NULL , ""Sifra"" TEXT NOT NULL , ""Lozinka"" TEXT NOT NULL , ""Mail"" TEXT, ""Telefon"" TEXT, ""Mail1"" TEXT , ""Telefon1"" TEXT, ""Ovlasti"" TEXT, ""OIB"" TEXT,""Ovlast"" INTEGER DEFAULT 1, ""Aktivan"" INTEGER DEFAULT 1)"

                        command.ExecuteNonQuery()


                        ' Smjene records shifts per operator, with an open end while DatumDo is
                        ' NULL.
                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS ""Smjene"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDOperater"" INTEGER NOT NULL , ""DatumOd"" DATETIME NOT NULL , ""DatumDo"" DATETIME)"
                        command.ExecuteNonQuery()

                    Else
                        ' In a SQLite UPDATE every right-hand side reads the row's old values, so
                        ' OIB gets the old Aktivan text even though Aktivan is set in the same
                        ' statement. This runs on every start, but after one pass no row has OIB
                        ' '-2' any more.
                        command.CommandText = "UPDATE Operateri SET OIB = Aktivan, Aktivan = - 2 where OIB ='-2' AND length(Aktivan) > 2"
                        command.ExecuteNonQuery()


                    End If

                    If PostojeVozila = False Then
                        ' Vozila holds only a name per vehicle.
                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS ""Vozila"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""Naziv"" TEXT NOT NULL)"
                        command.ExecuteNonQuery()

                    End If


                    ' The groups are inserted with fixed IDs 0 and 1. Partneri gets its
                    ' IDGrupa column only here, so that column exists exactly when this table
                    ' was created by this code.
                    If PostojeGrupePartnera = False Then
                        ' Both ID and Naziv are UNIQUE, so the two seed rows cannot be added
                        ' twice.
                        command.CommandText = "CREATE  TABLE ""GrupePartnera"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL  UNIQUE , ""Naziv"" TEXT NOT NULL  UNIQUE )"
                        command.ExecuteNonQuery()

                        ' An explicit ID of 0 is accepted in an AUTOINCREMENT column. Later
                        ' automatic IDs continue above the highest stored value.
                        command.CommandText = "INSERT INTO GrupePartnera (ID, Naziv) VALUES (0, 'Kupci')"
                        command.ExecuteNonQuery()

                        command.CommandText = "INSERT INTO GrupePartnera (ID, Naziv) VALUES (1, 'Dobavljači')"
                        command.ExecuteNonQuery()

                        ' Existing partners get NULL in IDGrupa, not group 0 or 1.
                        command.CommandText = "ALTER TABLE ""Partneri"" ADD  ""IDGrupa"" INTEGER"
                        command.ExecuteNonQuery()

                    End If


                    ' Warehouse 0 'Osnovno' is inserted with a fixed ID. The new
                    ' Artikli.IDSkladiste defaults to 0, so every existing article points at
                    ' it.
                    If PostojeSkladista = False Then
                        ' The warehouse table gets the same ID and unique Naziv shape as
                        ' GrupePartnera.
                        command.CommandText = "CREATE  TABLE ""Skladista"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL  UNIQUE , ""Naziv"" TEXT NOT NULL  UNIQUE )"
                        command.ExecuteNonQuery()

                        command.CommandText = "INSERT INTO Skladista (ID, Naziv) VALUES (0, 'Osnovno')"
                        command.ExecuteNonQuery()
                        command.CommandText = "ALTER TABLE ""Artikli"" ADD  ""IDSkladiste"" INTEGER NOT NULL  DEFAULT 0"
                        command.ExecuteNonQuery()

                    End If

                    ' The flag is True only when DodatniTekst was just added to
                    ' DostavnicaArtikli and DostavnicaMaloArtikli in this run. The backfill
                    ' then copies the article or service Dodatno text into lines that have
                    ' none yet.
                    If DodanDostavnicaArtikliDodatniTekst Then
                        ' Article lines (artikal = 1) take Dodatno from Artikli by ID. A line
                        ' whose article is gone gets NULL, since the subquery returns no row.
                        command.CommandText = "UPDATE DostavnicaArtikli SET DodatniTekst = (SELECT Dodatno FROM Artikli WHERE Artikli.ID = IDArtikal) WHERE artikal = 1 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        ' Service lines (artikal = 0) look up Usluge through the same IDArtikal
                        ' column, so the meaning of IDArtikal depends on artikal.
                        command.CommandText = "UPDATE DostavnicaArtikli SET DodatniTekst = (SELECT Dodatno FROM Usluge WHERE Usluge.ID = IDArtikal) WHERE artikal = 0 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()


                        ' The retail delivery lines are backfilled in the same two steps.
                        command.CommandText = "UPDATE DostavnicaMaloArtikli SET DodatniTekst = (SELECT Dodatno FROM Artikli WHERE Artikli.ID = IDArtikal) WHERE artikal = 1 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        command.CommandText = "UPDATE DostavnicaMaloArtikli SET DodatniTekst = (SELECT Dodatno FROM Usluge WHERE Usluge.ID = IDArtikal) WHERE artikal = 0 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                    End If
                    If PostojeDobavljaciDostavnice = False Then

                        ' This definition includes every column the DostavniceDobavljaca branch
                        ' checks for. The Skonto and IDOperater checks still find them missing on
                        ' the next run and add them.
                        command.CommandText = "CREATE TABLE DostavniceDobavljaca (ID INTEGER PRIMARY KEY, Broj INTEGER, Datum DATETIME, Partner INTEGER, Odgoda INTEGER, storno INTEGER, DobavljacBroj TEXT, Kupovni DECIMAL, Rabat DECIMAL, Ukupno DECIMAL, Porez DECIMAL,  Sveukupno DECIMAL, ProdajaUkupno DECIMAL, IDUFaktura INTEGER , Komentar TEXT, ""IDValuta"" INTEGER, ""Jedinica"" DECIMAL NOT NULL  DEFAULT 1, ""Tecaj"" DECIMAL NOT NULL  DEFAULT 1, ""Kvacica"" INTEGER NOT NULL  DEFAULT 0, ""Ovisni"" DECIMAL NOT NULL  DEFAULT 0)"
                        command.ExecuteNonQuery()

                        ' The line table is created with Ovisni, IDSkladiste and
                        ' MaloprodajnaCijena. DodatniTekst, Skonto and SkontoPosto are added by
                        ' the loop on the next run.
                        command.CommandText = "CREATE TABLE DostavniceDobavljacaArtikli (ID INTEGER PRIMARY KEY, IDArtikal INTEGER, IDDostavnica INTEGER, Sifra TEXT, Naziv TEXT, Kolicina DECIMAL,  Kupovna DECIMAL, Rabat DECIMAL, RabatPosto DECIMAL,NabCijena DECIMAL, ProdCijena DECIMAL, Grupa INTEGER, Mjera INTEGER,  rbr INTEGER, tbp INTEGER, TBPNabava INTEGER, PorezNabava DECIMAL, PorezStopaNabava DECIMAL, Ovisni DECIMAL DEFAULT 0, IDSkladiste INTEGER,MaloprodajnaCijena DECIMAL)"
                        command.ExecuteNonQuery()


                    End If
                    ' The flag is set only in branches that just added a DodatniTekst column
                    ' to one of the line tables. It is not set merely because a table exists.
                    ' The backfill then copies Dodatno from Artikli (artikal = 1) or Usluge
                    ' (artikal = 0) into lines whose DodatniTekst is still NULL. Lines that
                    ' already have text keep it.
                    If DodanFakturaArtikliDodatniTekst = True Then

                        ' Each UPDATE touches only rows whose DodatniTekst is NULL, so text
                        ' written after the column was added stays as it is.
                        command.CommandText = "UPDATE FakturaArtikli SET DodatniTekst = (SELECT Dodatno FROM Artikli WHERE Artikli.ID = IDArtikal) WHERE artikal = 1 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        command.CommandText = "UPDATE FakturaArtikli SET DodatniTekst = (SELECT Dodatno FROM Usluge WHERE Usluge.ID = IDArtikal) WHERE artikal = 0 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        ' Retail invoice lines get the same two-step backfill.
                        command.CommandText = "UPDATE FakturaArtikliMalo SET DodatniTekst = (SELECT Dodatno FROM Artikli WHERE Artikli.ID = IDArtikal) WHERE artikal = 1 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        command.CommandText = "UPDATE FakturaArtikliMalo SET DodatniTekst = (SELECT Dodatno FROM Usluge WHERE Usluge.ID = IDArtikal) WHERE artikal = 0 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        ' Offer lines get the same two-step backfill.
                        command.CommandText = "UPDATE PonudaArtikli SET DodatniTekst = (SELECT Dodatno FROM Artikli WHERE Artikli.ID = IDArtikal) WHERE artikal = 1 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        command.CommandText = "UPDATE PonudaArtikli SET DodatniTekst = (SELECT Dodatno FROM Usluge WHERE Usluge.ID = IDArtikal) WHERE artikal = 0 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        ' Periodic lines use the same artikal flag to choose between Artikli and
                        ' Usluge.
                        command.CommandText = "UPDATE PeriodOsnovniArtikli SET DodatniTekst = (SELECT Dodatno FROM Artikli WHERE Artikli.ID = IDArtikal) WHERE artikal = 1 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        command.CommandText = "UPDATE PeriodOsnovniArtikli SET DodatniTekst = (SELECT Dodatno FROM Usluge WHERE Usluge.ID = IDArtikal) WHERE artikal = 0 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        ' Instalment lines are the last of the five tables that share the flag.
                        command.CommandText = "UPDATE RateOsnovniArtikli SET DodatniTekst = (SELECT Dodatno FROM Artikli WHERE Artikli.ID = IDArtikal) WHERE artikal = 1 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                        command.CommandText = "UPDATE RateOsnovniArtikli SET DodatniTekst = (SELECT Dodatno FROM Usluge WHERE Usluge.ID = IDArtikal) WHERE artikal = 0 AND DodatniTekst IS NULL"
                        command.ExecuteNonQuery()

                    End If

                    If PostojeArtikliInoNaziv = False Then
                        ' The foreign-name rows are keyed by document and line ID with no primary
                        ' key, so one line can have several.
                        command.CommandText = "CREATE  TABLE ""PonudaArtikliIno"" (""IDPonuda"" INTEGER NOT NULL , ""IDPonudaArtikal"" INTEGER NOT NULL , ""Naziv"" TEXT NOT NULL , ""DodatniTekst"" TEXT)"
                        command.ExecuteNonQuery()
                        ' FakturaArtikliIno has the same shape for invoice lines.
                        command.CommandText = "CREATE  TABLE ""FakturaArtikliIno"" (""IDFaktura"" INTEGER NOT NULL , ""IDFakturaArtikal"" INTEGER NOT NULL , ""Naziv"" TEXT NOT NULL , ""DodatniTekst"" TEXT)"
                        command.ExecuteNonQuery()
                        ' FakturaArtikliMaloIno has the same shape for retail invoice lines.
                        command.CommandText = "CREATE  TABLE ""FakturaArtikliMaloIno"" (""IDFaktura"" INTEGER NOT NULL , ""IDFakturaArtikal"" INTEGER NOT NULL , ""Naziv"" TEXT NOT NULL , ""DodatniTekst"" TEXT)"
                        command.ExecuteNonQuery()


                    End If
                    ' The old purchase-action and order-reply tables are dropped whenever
                    ' NabavneAkcije is still present. IF EXISTS lets the drop go ahead even if
                    ' some of them are already gone.
                    If postoje_nabavne_akcije = True Then

                        ' Child tables are dropped before the parent tables, so no foreign key
                        ' stands in the way if foreign keys are on.
                        command.CommandText = "DROP TABLE IF EXISTS ""NabavneAkcijeArtikli"""
                        command.ExecuteNonQuery()

                        command.CommandText = "DROP TABLE IF EXISTS ""NabavneAkcijePartner"""
                        command.ExecuteNonQuery()

                        command.CommandText = "DROP TABLE IF EXISTS ""NabavneAkcije"""
                        command.ExecuteNonQuery()

                        ' The order-reply tables go in the same block, even though their own
                        ' presence is not checked.
                        command.CommandText = "DROP TABLE IF EXISTS ""NarudzbenicaOdgovor"""
                        command.ExecuteNonQuery()

                        command.CommandText = "DROP TABLE IF EXISTS ""NarudzbenicaOdgovorArtikli"""
                        command.ExecuteNonQuery()

                    End If
                    If PostojePlaner = False Then
                        ' A, R, G and B are four integer columns stored for each planner entry,
                        ' and Vrsta defaults to 0.
                        command.CommandText = "CREATE  TABLE ""Planer"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""DatumOd"" DATETIME NOT NULL , ""DatumDo"" DATETIME NOT NULL , ""Tekst"" TEXT, ""A"" INTEGER, ""R"" INTEGER, ""G"" INTEGER, ""B"" INTEGER, ""Vrsta"" INTEGER NOT NULL  DEFAULT 0)"
                        command.ExecuteNonQuery()

                    End If

                    If PostojeUFakturePlacanje = False Then
                        ' The payments table must exist before the INSERT below copies the paid
                        ' incoming invoices into it.
                        command.CommandText = "CREATE  TABLE ""UFakturePlacanje"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDUFakture"" INTEGER NOT NULL , ""Datum"" DATETIM NOT NULL , ""Iznos"" DECIMAL NOT NULL , ""rbr"" INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        ' Each paid, non-cancelled incoming invoice becomes a single payment
                        ' of its full Sveukupno on PlacenoDatum, with rbr 1. Datum is NOT
                        ' NULL, so a paid invoice with no PlacenoDatum is dated on the invoice's
                        ' own Datum. The Placeno columns were added in the loop with default 0,
                        ' so databases that lacked them migrate no rows.
                        command.CommandText = "INSERT INTO UFakturePlacanje (IDUFakture, Datum, Iznos, rbr) SELECT ID, IFNULL(PlacenoDatum, Datum), Sveukupno, 1 FROM UFakture WHERE Placeno = 1 AND storno = 0"
                        command.ExecuteNonQuery()

                    End If
                    If PostojeValute = False Then
                        ' A new Valute table already has Osnovna and the four print-name columns,
                        ' so the Valute branch adds nothing to it on the next run.
                        command.CommandText = "CREATE TABLE ""Valute"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""Sifra"" TEXT NOT NULL , ""Naziv"" TEXT NOT NULL , ""Oznaka"" TEXT NOT NULL, ""Osnovna"" INTEGER NOT NULL  DEFAULT 0, ""NazivIspis"" TEXT NOT NULL  DEFAULT '', ""PodNazivIspis"" TEXT NOT NULL  DEFAULT '', ""NazivIspisMnozina"" TEXT NOT NULL  DEFAULT '', ""PodNazivIspisMnozina"" TEXT NOT NULL  DEFAULT '' )"
                        command.ExecuteNonQuery()

                        ' Tecaj stores one rate per currency and date, with its unit, and has no
                        ' unique constraint.
                        command.CommandText = "CREATE TABLE ""Tecaj"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDValuta"" INTEGER NOT NULL , ""Datum"" DATETIME NOT NULL , ""Jedinica"" DECIMAL NOT NULL , ""Iznos"" DECIMAL NOT NULL )"
                        command.ExecuteNonQuery()

                        ' Only HRK is marked Osnovna = 1; the others take the default 0.
                        command.CommandText = "INSERT INTO Valute(Sifra, Naziv, Oznaka, Osnovna, NazivIspis, PodNazivIspis, NazivIspisMnozina, PodNazivIspisMnozina) VALUES('HRK', 'Hrvatska kuna', 'kn', 1, 'kuna', 'lipa', 'kune', 'lipe')"
                        command.ExecuteNonQuery()
                        ' EUR and the other inserts leave Osnovna out, so it takes the default 0.
                        command.CommandText = "INSERT INTO Valute(Sifra, Naziv, Oznaka, NazivIspis, PodNazivIspis, NazivIspisMnozina, PodNazivIspisMnozina) VALUES('EUR', 'Euro', '€','euro', 'cent', 'euros', 'cents')"
                        command.ExecuteNonQuery()
                        command.CommandText = "INSERT INTO Valute(Sifra, Naziv, Oznaka, NazivIspis, PodNazivIspis, NazivIspisMnozina, PodNazivIspisMnozina) VALUES('USD', 'Američki dolar', '$','dollar', 'cent', 'dollars', 'cents')"
                        command.ExecuteNonQuery()
                        ' This row stores Sifra 'BAM', with 'KM' only in Oznaka.
                        command.CommandText = "INSERT INTO Valute(Sifra, Naziv, Oznaka, NazivIspis, PodNazivIspis, NazivIspisMnozina, PodNazivIspisMnozina) VALUES('BAM', 'Konvertibilna marka', 'KM','marka', 'fening', 'marke', 'feninga')"
                        command.ExecuteNonQuery()
                        ' RSD is the last of the five seeded currencies.
                        command.CommandText = "INSERT INTO Valute(Sifra, Naziv, Oznaka, NazivIspis, PodNazivIspis, NazivIspisMnozina, PodNazivIspisMnozina) VALUES('RSD', 'Srpski dinar', 'din','dinar', 'para', 'dinara', 'pare')"
                        command.ExecuteNonQuery()
                    End If


                    ' The fixed IDs 0 and 1 match the DEFAULT 0 given to IDNacPlac on the
                    ' document tables, so existing documents point at the first method.
                    If PostojeNacinPlacanja = False Then
                        ' The table must exist before the two INSERTs below give it the fixed
                        ' rows.
                        command.CommandText = "CREATE TABLE ""NacinPlacanja"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""Naziv"" TEXT NOT NULL )"

                        command.ExecuteNonQuery()
                        command.CommandText = "INSERT INTO NacinPlacanja (ID, Naziv) VALUES (0, 'Virman')"
                        command.ExecuteNonQuery()
                        command.CommandText = "INSERT INTO NacinPlacanja (ID, Naziv) VALUES (1, 'Gotovina')"
                        command.ExecuteNonQuery()

                    End If

                    If PostojeZabiljeske = False Then
                        ' A note has RTF text, an optional date and partner, and a kind that
                        ' defaults to 0. IDOperater is added by the loop on the next run.
                        command.CommandText = "CREATE TABLE ""Zabiljeske"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""Rtf"" TEXT NOT NULL , ""Datum"" DATETIME, ""IDPartner"" INTEGER, ""Vrsta"" INTEGER NOT NULL  DEFAULT 0)"
                        command.ExecuteNonQuery()

                    End If

                    If PostojeKontakti = False Then
                        ' A partner contact has a required name and partner ID, with free-text
                        ' e-mail and phone fields.
                        command.CommandText = "CREATE TABLE ""PartneriKontakti"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""Ime"" TEXT NOT NULL , ""Email"" TEXT, ""Telefoni"" TEXT, ""IDPartner"" INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                    End If
                    If PostojeFakturePlacanje = False Then
                        ' Incoming and outgoing invoice payments use the same columns: invoice ID,
                        ' date, amount and line number.
                        command.CommandText = "CREATE TABLE ""FakturePlacanje"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDFakture"" INTEGER NOT NULL , ""Datum"" DATETIME NOT NULL , ""Iznos"" DECIMAL NOT NULL , ""rbr"" INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        ' This works the same way as the incoming-invoice migration: one
                        ' payment of Sveukupno per paid, non-cancelled invoice, dated
                        ' PlacenoDatum, or the invoice's Datum when that is NULL.
                        command.CommandText = "INSERT INTO FakturePlacanje (IDFakture, Datum, Iznos, rbr) SELECT ID, IFNULL(PlacenoDatum, Datum), Sveukupno, 1 FROM Fakture WHERE Placeno = 1 AND storno = 0"
                        command.ExecuteNonQuery()

                        ' The retail payments table is created under the same flag as
                        ' FakturePlacanje, so it never exists without it.
                        command.CommandText = "CREATE TABLE ""FaktureMaloPlacanje"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDFakture"" INTEGER NOT NULL , ""Datum"" DATETIME NOT NULL , ""Iznos"" DECIMAL NOT NULL , ""rbr"" INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        ' The migration rule is the same as for invoices: one payment of Sveukupno
                        ' per paid, non-cancelled retail invoice, dated PlacenoDatum or Datum.
                        command.CommandText = "INSERT INTO FaktureMaloPlacanje (IDFakture, Datum, Iznos, rbr) SELECT ID, IFNULL(PlacenoDatum, Datum), Sveukupno, 1 FROM FaktureMalo WHERE Placeno = 1 AND storno = 0"
                        command.ExecuteNonQuery()

                    End If

                    ' Everything from ProdajaRate through PeriodicniIzvrseno is created under
                    ' one flag taken from ProdajaRate.
                    If PostojeProdajaRate = False Then
                        ' ProdajaRate already has no TrenutniStatus or IDOperater here. The loop
                        ' adds both on the next run, and TrenutniStatus then goes through its
                        ' backfill.
                        command.CommandText = "CREATE TABLE ""ProdajaRate"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""Datum"" DATETIME NOT NULL , ""BrojRata"" INTEGER NOT NULL , ""OpcijaRate"" INTEGER NOT NULL , ""SDUM"" INTEGER NOT NULL , ""SBD"" INTEGER NOT NULL , ""SBDV"" INTEGER NOT NULL , ""SDUMK"" INTEGER NOT NULL , ""SDUMD"" INTEGER NOT NULL , ""BoolArtikliTekst"" INTEGER NOT NULL  DEFAULT 0, ""DodatniTekstArtikli"" TEXT, ""UvecanjePosto"" DECIMAL NOT NULL  DEFAULT 0, ""VrstaDokumenta"" INTEGER NOT NULL  DEFAULT 0)"
                        command.ExecuteNonQuery()

                        ' Each instalment row belongs to a sale through IDProdajaRate. IDDokument
                        ' stays NULL until a document is issued for it.
                        command.CommandText = "CREATE TABLE ""Rate"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL  DEFAULT 1, ""IDProdajaRate"" INTEGER NOT NULL , ""Rata"" INTEGER NOT NULL , ""DatumZadan"" DATETIME NOT NULL , ""DatumIzvrsen"" DATETIME, ""IDDokument"" INTEGER, ""Iznos"" DECIMAL NOT NULL , ""VrstaDokumenta"" INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        ' IDProdajaRate defaults to -1. The unique index created later allows only
                        ' one RateOsnovni row per sale, so only one row can keep that -1 default.
                        command.CommandText = "CREATE TABLE ""RateOsnovni"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDProdajaRate"" INTEGER NOT NULL  DEFAULT -1, ""IDPartner"" INTEGER NOT NULL , ""Iznos"" DECIMAL NOT NULL , ""Rabat"" DECIMAL NOT NULL , ""Ukupno"" DECIMAL NOT NULL , ""Porez"" DECIMAL NOT NULL , ""Sveukupno"" DECIMAL NOT NULL , ""Odgoda"" NUERIC NOT NULL )"
                        command.ExecuteNonQuery()

                        ' The line table has no DodatniTekst, Skonto or SkontoPosto. Those are
                        ' added by the loop on a later run.
                        command.CommandText = "CREATE TABLE ""RateOsnovniArtikli"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDRateOsnovni"" INTEGER NOT NULL , ""IDArtikal"" INTEGER NOT NULL , ""artikal"" INTEGER NOT NULL , ""CijenaNabava"" DECIMAL NOT NULL , ""NabCijena"" DECIMAL NOT NULL , ""Kolicina"" DECIMAL NOT NULL , ""Rabat"" DECIMAL NOT NULL , ""RabatPosto"" DECIMAL NOT NULL , ""Cijena"" DECIMAL NOT NULL , ""TBP"" INTEGER NOT NULL , ""PorezPosto"" DECIMAL NOT NULL , ""PorezIznos"" DECIMAL NOT NULL , ""Ukupno"" DECIMAL NOT NULL , ""rbr"" INTEGER NOT NULL )"
                        command.ExecuteNonQuery()
                        ' RateOsnovniArtikliNormativ already has NormativNabCijena, so its loop
                        ' check passes.
                        command.CommandText = "CREATE TABLE ""RateOsnovniArtikliNormativ"" (""IDRateOsnovniArtikli"" INTEGER NOT NULL , ""IDArtikal"" INTEGER NOT NULL , ""Kolicina"" DECIMAL NOT NULL ,NormativNabCijena DECIMAL, ""artikal"" INTEGER NOT NULL , ""rbr"" INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        ' Periodicni keeps the schedule options, a status that starts at 1, and a
                        ' run count that starts at 1.
                        command.CommandText = "CREATE TABLE ""Periodicni"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""Datum"" DATETIME NOT NULL , ""BrojIzvrsiti"" INTEGER NOT NULL , ""OpcijaRate"" INTEGER NOT NULL , ""SDUM"" INTEGER NOT NULL , ""SBD"" INTEGER NOT NULL , ""SBDV"" INTEGER NOT NULL , ""SDUMK"" INTEGER NOT NULL , ""SDUMD"" INTEGER NOT NULL , ""BoolArtikliTekst"" INTEGER NOT NULL  DEFAULT 0, ""DodatniTekstArtikli"" TEXT, ""DatumDo"" DATETIME, ""TrenutniStatus"" INTEGER NOT NULL  DEFAULT 1, ""PutaIzvrsen"" INTEGER NOT NULL  DEFAULT 1, ""OpcijaZavrsetak"" INTEGER NOT NULL  DEFAULT 0)"
                        command.ExecuteNonQuery()
                        ' IDPeriod defaults to -1 and is unique through the index created later,
                        ' so each periodic schedule has at most one base row.
                        command.CommandText = "CREATE TABLE ""PeriodOsnovni"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDPeriod"" INTEGER NOT NULL  DEFAULT -1, ""IDPartner"" INTEGER NOT NULL , ""Odgoda"" NUERIC NOT NULL, ""DatumIzvrsen"" DATETIME NOT NULL , ""IDDokument"" INTEGER , ""VrstaDokumenta"" INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        ' Periodic lines store quantity and discount percent. Prices come from
                        ' elsewhere.
                        command.CommandText = "CREATE TABLE ""PeriodOsnovniArtikli"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""IDPeriodOsnovni"" INTEGER NOT NULL , ""IDArtikal"" INTEGER NOT NULL , ""artikal"" INTEGER NOT NULL , ""Kolicina"" DECIMAL NOT NULL , ""RabatPosto"" DECIMAL NOT NULL , ""rbr"" INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        ' Each executed period is recorded with the document it produced.
                        command.CommandText = "CREATE TABLE ""PeriodicniIzvrseno"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL  DEFAULT 1, ""IDPeriodicni"" INTEGER NOT NULL , ""IDDokument"" INTEGER NOT NULL , ""VrstaDokumenta"" INTEGER NOT NULL , ""Datum"" DATETIME NOT NULL )"
                        command.ExecuteNonQuery()
                    End If
                    ' The normative price tables and all four document normative tables are
                    ' created only when NormativPravi is missing.
                    If PostojeNormativPravi = False Then
                        ' NormativPravi must exist before the fund block below sets its IDFond,
                        ' and before the triggers are created on the normative tables.
                        command.CommandText = "CREATE TABLE [NormativPravi] ([ID] INTEGER PRIMARY KEY NOT NULL , [Sifra] TEXT  NOT NULL,[Naziv] TEXT NOT NULL, [IDPorez] INTEGER NOT NULL, [IDMjera] INTEGER NOT NULL, [Cijena] DECIMAL NOT NULL)"
                        command.ExecuteNonQuery()

                        ' Artikal in the component rows marks whether IDArtikal is an article or a
                        ' service.
                        command.CommandText = "CREATE TABLE [NormativPraviArtikli] ([ID] INTEGER PRIMARY KEY NOT NULL , [IDNormativ] INTEGER NOT NULL , [IDArtikal] INTEGER NOT NULL , [Artikal] INTEGER NOT NULL , [Kolicina] DECIMAL NOT NULL, [rbr] INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        ' The document normative tables already have NormativNabCijena, and the
                        ' insert triggers created after this fill it.
                        command.CommandText = "CREATE TABLE [FakturaNormativ] ([IDFakturaArtikli] INTEGER NOT NULL, [IDFaktura] INTEGER NOT NULL, [IDArtikal] INTEGER NOT NULL , [Kolicina] DECIMAL NOT NULL,NormativNabCijena DECIMAL, [Artikal] INTEGER NOT NULL , [rbr] INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE TABLE [FakturaMaloNormativ] ([IDFakturaArtikli] INTEGER NOT NULL , [IDFaktura] INTEGER NOT NULL, [IDArtikal] INTEGER NOT NULL , [Kolicina] DECIMAL NOT NULL,NormativNabCijena DECIMAL, [Artikal] INTEGER NOT NULL , [rbr] INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE TABLE [DostavnicaNormativ] ([IDDostavnicaArtikli] INTEGER NOT NULL, [IDDostavnica] INTEGER NOT NULL, [IDArtikal] INTEGER NOT NULL , [Kolicina] DECIMAL NOT NULL,NormativNabCijena DECIMAL, [Artikal] INTEGER NOT NULL , [rbr] INTEGER NOT NULL )"
                        command.ExecuteNonQuery()

                        command.CommandText = "CREATE TABLE [DostavnicaMaloNormativ] ([IDDostavnicaArtikli] INTEGER NOT NULL , [IDDostavnica] INTEGER NOT NULL, [IDArtikal] INTEGER NOT NULL , [Kolicina] DECIMAL NOT NULL, [Artikal] INTEGER NOT NULL ,NormativNabCijena DECIMAL, [rbr] INTEGER NOT NULL )"
                        ' In this table NormativNabCijena comes after Artikal in the column list.
                        ' Column order does not matter to the named INSERT and UPDATE statements
                        ' in this code.
                        command.ExecuteNonQuery()
                    End If

                    If PostojeNormativ = False Then
                        ' Normativ has a Sifra that a unique index created later keeps distinct.
                        command.CommandText = "CREATE TABLE [Normativ] ([ID] INTEGER PRIMARY KEY NOT NULL , [Sifra] TEXT  NOT NULL,[Naziv] TEXT NOT NULL)"
                        command.ExecuteNonQuery()
                        ' Normative components carry their own discount per row.
                        command.CommandText = "CREATE TABLE [NormativArtikli] ([ID] INTEGER PRIMARY KEY NOT NULL , [IDNormativ] INTEGER NOT NULL , [IDArtikal] INTEGER NOT NULL , [Artikal] INTEGER NOT NULL , [Kolicina] DECIMAL NOT NULL , [Rabat] DECIMAL NOT NULL , [rbr] INTEGER NOT NULL )"

                        command.ExecuteNonQuery()
                    End If


                    If PostojeMailAdrese = False Then
                        ' Each address row has a required address and an optional display name.
                        command.CommandText = "CREATE TABLE [mail_adrese] ([ID] INTEGER  NOT NULL PRIMARY KEY AUTOINCREMENT,[adresa] TEXT  NOT NULL,[naziv] TEXT  NULL)"
                        command.ExecuteNonQuery()
                    End If

                    If PostojeMailPoruke = False Then
                        ' Each message row has a required body and an optional subject.
                        command.CommandText = "CREATE TABLE [mail_poruke] ([ID] INTEGER  NOT NULL PRIMARY KEY AUTOINCREMENT,[poruka] TEXT  NOT NULL, [naslov] TEXT  NULL)"
                        command.ExecuteNonQuery()
                    End If


                    If PostojeDostavnice = False Then


                        ' Tables created after the loop have only the columns written here.
                        ' The columns the loop adds to existing Dostavnice (MailCheck, Skonto,
                        ' IDValuta and others) reach them on the next run.
                        command.CommandText = "CREATE TABLE 'Dostavnice' (storno INTEGER, Datum DATETIME, ID INTEGER PRIMARY KEY, Iznos INTEGER, Odgoda INTEGER, Partner INTEGER, Porez DECIMAL, Sveukupno DECIMAL, Ukupno DECIMAL, Broj INTEGER, Rabat DECIMAL, Placeno INTEGER DEFAULT 0, PlacenoDatum DATETIME, BrojDodatno TEXT, IDFaktura INTEGER)"
                        command.ExecuteNonQuery()

                        ' The wholesale line table has no DodatniTekst or Skonto here. The
                        ' DostavnicaArtikli branch adds them, for both line tables, on the next
                        ' run.
                        command.CommandText = "CREATE TABLE 'DostavnicaArtikli' (artikal INTEGER, rbr INTEGER, Mjera INTEGER, Ukupno DECIMAL, PorezIznos DECIMAL, PorezStopa DECIMAL, TBP INTEGER, Cijena DECIMAL, Rabat DECIMAL, RabatPosto DECIMAL, NabCijena DECIMAL, CijenaNabava DECIMAL, Kolicina DECIMAL, Naziv TEXT, Sifra TEXT, ID INTEGER PRIMARY KEY, IDArtikal INTEGER, IDDostavnica INTEGER)"
                        command.ExecuteNonQuery()

                    End If

                    If PostojeDostavniceMalo = False Then

                        ' The same holds here: the extra DostavniceMalo columns are added by
                        ' the loop on the following run.
                        command.CommandText = "CREATE TABLE 'DostavniceMalo' (storno INTEGER, Datum DATETIME, ID INTEGER PRIMARY KEY, Iznos DECIMAL, Odgoda INTEGER, Partner INTEGER, Porez DECIMAL, Sveukupno DECIMAL, Ukupno DECIMAL, Broj INTEGER, Rabat DECIMAL, Placeno INTEGER DEFAULT 0, PlacenoDatum DATETIME, BrojDodatno TEXT, IDFaktura INTEGER)"
                        command.ExecuteNonQuery()
                        ' The retail line table depends on the wholesale branch for its later
                        ' columns, since it has no branch of its own.
                        command.CommandText = "CREATE TABLE 'DostavnicaMaloArtikli' (artikal INTEGER, rbr INTEGER, Mjera INTEGER, Ukupno DECIMAL, PorezIznos DECIMAL, PorezStopa DECIMAL, TBP INTEGER, Cijena DECIMAL, Rabat DECIMAL, RabatPosto DECIMAL, NabCijena DECIMAL, CijenaNabava DECIMAL, Kolicina DECIMAL, Naziv TEXT, Sifra TEXT, ID INTEGER PRIMARY KEY, IDArtikal INTEGER, IDDostavnica INTEGER)"
                        command.ExecuteNonQuery()

                    End If

                    If PostojeZirac = False Then

                        ' Pocetno has the text '0' as its default, which SQLite stores as a number
                        ' in a DECIMAL column. Here DatumOtvoren is already present, so the Zirac
                        ' branch finds it.
                        command.CommandText = "CREATE TABLE [Zirac] ([ID] INTEGER  PRIMARY KEY NOT NULL,[Ziro] TEXT  NOT NULL,[Pocetno] DECIMAL DEFAULT '0' NOT NULL,[Banka] TEXT  NULL, `DatumOtvoren` DATETIME)"
                        command.ExecuteNonQuery()

                        ' ZiracPromet already has VrstaDokumenta here, so its loop check passes on
                        ' later runs.
                        command.CommandText = "CREATE TABLE [ZiracPromet] ([ID] INTEGER  NOT NULL PRIMARY KEY AUTOINCREMENT,[Datum] DATE  NOT NULL,[Iznos] DECIMAL  NOT NULL,[IDDokument] INTEGER  NULL,[Vrsta] INTEGER  NULL,[Komentar] TEXT  NULL,[IDZirac] INTEGER  NOT NULL, [VrstaDokumenta] INTEGER NOT NULL  DEFAULT 0)"
                        command.ExecuteNonQuery()

                    End If

                    ' The flag is True if either PonudaDostavnice or FakturaDostavnice exists.
                    ' All three link tables are created only when neither does.
                    If PostojeDostavnicaFaktura = False Then

                        ' The three link tables have the same shape with no key, so a document and
                        ' a delivery note can be linked more than once.
                        command.CommandText = "CREATE TABLE [FakturaDostavnice] ([IDFaktura] INTEGER  NOT NULL,[IDDostavnica] INTEGER  NOT NULL,[rbr] INTEGER  NOT NULL)"
                        command.ExecuteNonQuery()
                        command.CommandText = "CREATE TABLE [FakturaMaloDostavnice] ([IDFaktura] INTEGER  NOT NULL,[IDDostavnica] INTEGER  NOT NULL,[rbr] INTEGER  NOT NULL)"
                        command.ExecuteNonQuery()
                        command.CommandText = "CREATE TABLE [PonudaDostavnice] ([IDPonuda] INTEGER  NOT NULL,[IDDostavnica] INTEGER  NOT NULL,[rbr] INTEGER  NOT NULL)"
                        command.ExecuteNonQuery()
                    End If

                    ' Fondovi and FondoviPrometi are created together, and the default funds
                    ' are seeded only on this run.
                    If PostojeFondovi = False Then
                        ' Fondovi must exist before the fixed funds are inserted and before the
                        ' articles are pointed at the base fund.
                        command.CommandText = "CREATE TABLE  IF NOT EXISTS ""Fondovi"" (""ID"" INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL , ""Naziv"" NVARCHAR NOT NULL , ""IDPorez"" INTEGER, ""Posto"" DECIMAL  , ""IDFondParent"" INTEGER, ""RbrFondParent"" INTEGER DEFAULT 0, ""Sustav"" INTEGER NOT NULL  DEFAULT -1, ""Aktivan"" INTEGER NOT NULL  DEFAULT 1, ""Uvjetan"" INTEGER NOT NULL  DEFAULT 1)"
                        command.ExecuteNonQuery()

                        ' Fund movements are removed with their fund under the cascade, when
                        ' foreign keys are on.
                        command.CommandText = "CREATE  TABLE  IF NOT EXISTS [FondoviPrometi] ([ID] INTEGER PRIMARY KEY  AUTOINCREMENT  NOT NULL, [IDFond] INTEGER NOT NULL CONSTRAINT [f_k_Fondovi_FondPromet] REFERENCES [Fondovi]([ID]) ON DELETE CASCADE, [IDDokument] INTEGER NOT NULL DEFAULT (-1), [VrstaDokument] INTEGER NOT NULL DEFAULT (-1), [Datum] DATETIME NOT NULL, [Iznos] DECIMAL NOT NULL, [Komentar] TEXT,[IDPrometParent] INTEGER)"
                        command.ExecuteNonQuery()

                        command.CommandText = "SELECT COUNT(*) FROM Porezi"

                        Dim kolikopor As Object
                        ' ExecuteScalar returns the single count as an Object, boxed as a number.
                        ' CInt then reads it.
                        kolikopor = command.ExecuteScalar()

                        ' COUNT(*) always returns a row. The check only skips the tax-based
                        ' funds when Porezi is empty.
                        If kolikopor IsNot Nothing AndAlso Not kolikopor.Equals(DBNull.Value) AndAlso CInt(kolikopor) > 0 Then
                            ' There is one fund per tax with a non-zero combined rate. Posto
                            ' is Stopa + Stopa1; for example, Stopa 25 and Stopa1 0 gives 25.
                            ' This relies on Stopa1, which the Porezi branch of the loop adds
                            ' to older tables, so it must run after the loop. ORDER BY Stopa
                            ' hands out IDs in rate order.
                            command.CommandText = "INSERT INTO Fondovi(Naziv, IDPorez, Posto, Sustav, Aktivan, Uvjetan) SELECT Naziv, ID, Stopa + Stopa1, -1,1, 0 FROM Porezi WHERE Stopa + Stopa1 > 0 ORDER BY Stopa"
                            ' Each tax row with Stopa + Stopa1 > 0 becomes one fund with Uvjetan
                            ' 0, so a 0% tax gets no fund.
                            command.ExecuteNonQuery()
                        End If


                        ' The three fixed funds are told apart by Uvjetan -3, -2 and -1, and
                        ' later code finds them by those values, not by ID.
                        command.CommandText = "INSERT INTO Fondovi(Naziv, IDPorez, Posto, Sustav, Aktivan, Uvjetan) VALUES( 'Nabava', NULL, 100, -1,1,-3)"
                        ' Nabava is the fixed fund with Uvjetan -3.
                        command.ExecuteNonQuery()
                        command.CommandText = "INSERT INTO Fondovi(Naziv, IDPorez, Posto, Sustav, Aktivan, Uvjetan) VALUES( 'Osnovni fond (zarada)', NULL, 100, -1,1,-2)"
                        ' The fund with Uvjetan -2 is the one every article, service and normative
                        ' is assigned to just below.
                        command.ExecuteNonQuery()
                        command.CommandText = "INSERT INTO Fondovi(Naziv, IDPorez, Posto, Sustav, Aktivan, Uvjetan) VALUES( 'Nepotpuna plaćanja', NULL, 100, -1,1,-1)"
                        ' Nepotpuna plaćanja is the fund with Uvjetan -1.
                        command.ExecuteNonQuery()
                        ' Every article, service and normative is set to the fund with Uvjetan
                        ' = -2, whatever fund it had before. This runs only on the run that
                        ' creates Fondovi.
                        command.CommandText = "UPDATE Artikli SET IDFond = (SELECT ID FROM Fondovi WHERE Uvjetan = -2);UPDATE Usluge SET IDFond = (SELECT ID FROM Fondovi WHERE Uvjetan = -2);UPDATE NormativPravi SET IDFond = (SELECT ID FROM Fondovi WHERE Uvjetan = -2)"
                        ' The three UPDATEs run in one call. If more than one fund had Uvjetan -2,
                        ' the subquery would take whichever row SQLite returns first.
                        command.ExecuteNonQuery()

                    End If



                    ' This runs on every start and overwrites IDArtikal from Sifra, so the
                    ' code is what ties a line to an article. The comparison ignores leading
                    ' and trailing spaces and letter case for ASCII letters only, since
                    ' SQLite's UPPER leaves other characters as they are. A code with no match
                    ' sets IDArtikal to NULL.
                    command.CommandText = "UPDATE UFaktureArtikli SET IDArtikal = (SELECT ID FROM Artikli WHERE TRIM(UPPER(Sifra))= TRIM(UPPER(UFaktureArtikli.Sifra))) WHERE artikal = 1 "
                    ' If two articles share the same code after trimming and upper-casing, the
                    ' subquery takes whichever row SQLite finds first. The non-unique Sifra index
                    ' kept below allows such duplicates.
                    command.ExecuteNonQuery()

                    ' Unlike the other relinks, this one has no artikal = 1 filter. Every
                    ' supplier delivery-note line is matched against Artikli.
                    command.CommandText = "UPDATE DostavniceDobavljacaArtikli SET IDArtikal = (SELECT ID FROM Artikli WHERE TRIM(UPPER(Sifra)) = TRIM(UPPER(DostavniceDobavljacaArtikli.Sifra)))"
                    ' Without the artikal filter, a line whose code matches no article gets
                    ' IDArtikal NULL, whatever kind of line it is.
                    command.ExecuteNonQuery()

                    ' Offer lines for articles are relinked the same way, while service lines
                    ' (artikal = 0) keep their IDArtikal.
                    command.CommandText = "  UPDATE PonudaArtikli SET IDArtikal = (SELECT ID FROM Artikli WHERE TRIM(UPPER(Sifra))= TRIM(UPPER(PonudaArtikli.Sifra))) WHERE artikal = 1"
                    command.ExecuteNonQuery()

                    ' Wholesale delivery lines for articles are relinked by code.
                    command.CommandText = "UPDATE DostavnicaArtikli SET IDArtikal = (SELECT ID FROM Artikli WHERE TRIM(UPPER(Sifra))= TRIM(UPPER(DostavnicaArtikli.Sifra))) WHERE artikal = 1"
                    command.ExecuteNonQuery()

                    ' Retail delivery lines for articles are relinked by code.
                    command.CommandText = "UPDATE DostavnicaMaloArtikli SET IDArtikal = (SELECT ID FROM Artikli WHERE TRIM(UPPER(Sifra))= TRIM(UPPER(DostavnicaMaloArtikli.Sifra))) WHERE artikal = 1"
                    command.ExecuteNonQuery()

                    ' Retail invoice lines are relinked under the table's current name, which the
                    ' rename branch may have set earlier in this run.
                    command.CommandText = "UPDATE FakturaArtikliMalo SET IDArtikal = (SELECT ID FROM Artikli WHERE TRIM(UPPER(Sifra))= TRIM(UPPER(FakturaArtikliMalo.Sifra))) WHERE artikal = 1"
                    command.ExecuteNonQuery()

                    ' Wholesale invoice lines for articles are relinked by code.
                    command.CommandText = "UPDATE FakturaArtikli SET IDArtikal = (SELECT ID FROM Artikli WHERE TRIM(UPPER(Sifra))= TRIM(UPPER(FakturaArtikli.Sifra))) WHERE artikal = 1"
                    command.ExecuteNonQuery()
                    ' A zero unit or rate is reset to 1, the value these columns default to.
                    command.CommandText = "UPDATE Fakture SET Jedinica=1 WHERE Jedinica=0"
                    command.ExecuteNonQuery()
                    command.CommandText = "UPDATE Fakture SET Tecaj=1 WHERE Tecaj=0"
                    ' Tecaj is reset to 1 when it is 0. NULL is not equal to 0, so NULL values are
                    ' left alone.
                    command.ExecuteNonQuery()
                    command.CommandText = "UPDATE FaktureMalo SET Jedinica=1 WHERE Jedinica=0"
                    ' Retail invoices get the same two resets.
                    command.ExecuteNonQuery()
                    command.CommandText = "UPDATE FaktureMalo SET Tecaj=1 WHERE Tecaj=0"
                    command.ExecuteNonQuery()
                    command.CommandText = "UPDATE Ponude SET Jedinica=1 WHERE Jedinica=0"
                    ' Offers get the same two resets.
                    command.ExecuteNonQuery()
                    command.CommandText = "UPDATE Ponude SET Tecaj=1 WHERE Tecaj=0"
                    command.ExecuteNonQuery()

                    ' IF NOT EXISTS means a changed definition never reaches a database that
                    ' already has this view. To change it, the view would have to be dropped
                    ' first, as is done for the bank views. Codes 0 to 9 mark the source table
                    ' in the order of the SELECTs. UNION removes identical rows.
                    command.CommandText = "CREATE  VIEW  IF NOT EXISTS ""PartnerDnevnik"" AS SELECT ID, Datum, Broj, Sveukupno, 0 AS VrstaDokumenta, [Partner] AS IDPartner FROM Ponude WHERE storno = 0 UNION SELECT ID, Datum, Broj, Sveukupno, 1 AS VrstaDokumenta, [Partner] AS IDPartner FROM Fakture WHERE storno = 0 UNION SELECT ID, Datum, Broj, Sveukupno, 2 AS VrstaDokumenta, [Partner] AS IDPartner FROM FaktureMalo WHERE storno = 0 UNION SELECT ID, Datum, Broj, Sveukupno, 3 AS VrstaDokumenta, [Partner] AS IDPartner FROM Dostavnice WHERE storno = 0 UNION SELECT ID, Datum, Broj, Sveukupno, 4 AS VrstaDokumenta, [Partner] AS IDPartner FROM DostavniceMalo WHERE storno = 0 UNION SELECT ID, Datum, Broj, ProdajaUkupno AS Sveukupno, 5 AS VrstaDokumenta, [Partner] AS IDPartner FROM PovratKupcima WHERE storno = 0 UNION SELECT ID, Datum, Broj, Vrijednost AS Sveukupno, 6 AS VrstaDokumenta, IDPartner FROM Narudzbenica WHERE storno = 0 UNION SELECT ID, Datum, Broj, Sveukupno, 7 AS VrstaDokumenta, [Partner] AS IDPartner FROM DostavniceDobavljaca WHERE storno = 0 UNION SELECT ID, Datum, Broj, Sveukupno, 8 AS VrstaDokumenta, [Partner] AS IDPartner FROM UFakture WHERE storno = 0 UNION SELECT ID, Datum, Broj, NabavaUkupno AS Sveukupno, 9 AS VrstaDokumenta, [Partner] AS IDPartner FROM PovratDobavljacima WHERE storno = 0"
                    ' The view combines ten document types. Offers are 0, invoices 1, retail
                    ' invoices 2, then the delivery notes, returns, orders, supplier delivery
                    ' notes, incoming invoices and supplier returns.
                    command.ExecuteNonQuery()

                    ' The old ArtikalDnevnik view is removed on every run. Readers use
                    ' ArtikalDnevnikNovi, which is dropped too, so the definition below
                    ' takes effect on existing databases.
                    command.CommandText = "DROP view if exists ArtikalDnevnik"
                    ' ArtikalDnevnik is removed and nothing here creates it again.
                    command.ExecuteNonQuery()
                    command.CommandText = "DROP view if exists ArtikalDnevnikNovi"
                    ' Dropping ArtikalDnevnikNovi just before the CREATE makes that CREATE always
                    ' run, even though it keeps IF NOT EXISTS.
                    command.ExecuteNonQuery()
                    ' Outgoing documents give negative quantities, and incoming ones (5, 7, 8)
                    ' give positive quantities. Inventories give KolicinaNova. A normative row
                    ' is multiplied by its parent line quantity: 2 per unit on a line of 3
                    ' gives -6. Broji is 0 for an invoice with a non-cancelled delivery note
                    ' pointing at it through IDFaktura, and 1 otherwise. UNION merges rows
                    ' that are identical in every column.
                    command.CommandText = "CREATE  VIEW  IF NOT EXISTS ""ArtikalDnevnikNovi"" AS SELECT t1.ID AS ID, Datum, Broj, 0-Kolicina AS Kolicina, 0 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, 0 Broji  FROM Ponude t1 LEFT OUTER JOIN PonudaArtikli t2 on t1.ID = t2.IDPonuda LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID  WHERE artikal=1  AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj, 0 - Kolicina AS Kolicina, 1 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, CASE WHEN (SELECT COUNT(*) FROM Dostavnice WHERE IDFaktura = t1.ID AND storno = 0) > 0 then 0 ELSE 1 END AS Broji  FROM Fakture t1  LEFT OUTER JOIN FakturaArtikli t2 ON t1.ID = t2.IDFaktura LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID  WHERE artikal=1  AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj , 0 -(Kolicina * (SELECT Kolicina FROM FakturaArtikli WHERE ID = FakturaNormativ.IDFakturaArtikli)) AS Kolicina, 1 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, CASE WHEN (SELECT COUNT(*) FROM Dostavnice WHERE IDFaktura = t1.ID AND storno = 0) > 0 then 0 ELSE 1 END AS Broji  FROM FakturaNormativ LEFT OUTER JOIN Fakture t1 ON IDFaktura= t1.ID LEFT OUTER JOIN Partneri t3 ON t1.Partner = t3.ID WHERE Artikal= 1 AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj, 0- Kolicina AS Kolicina, 2 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, CASE WHEN (SELECT COUNT(*) FROM DostavniceMalo WHERE IDFaktura = t1.ID AND storno = 0) > 0 then 0 ELSE 1 END AS Broji   FROM FaktureMalo t1 LEFT OUTER JOIN FakturaArtikliMalo t2 ON t1.ID = t2.IDFaktura LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID   WHERE artikal=1 AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj , 0 -(Kolicina * (SELECT Kolicina FROM FakturaArtikliMalo WHERE ID = FakturaMaloNormativ.IDFakturaArtikli)) AS Kolicina, 2 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, CASE WHEN (SELECT COUNT(*) FROM DostavniceMalo WHERE IDFaktura = t1.ID AND storno = 0) > 0 then 0 ELSE 1 END AS Broji  FROM FakturaMaloNormativ LEFT OUTER JOIN FaktureMalo t1 ON IDFaktura= t1.ID LEFT OUTER JOIN Partneri t3 ON t1.Partner = t3.ID WHERE Artikal= 1 AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj, 0 -Kolicina AS Kolicina, 3 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal,1 AS Broji FROM Dostavnice  t1 LEFT OUTER JOIN DostavnicaArtikli t2 ON t1.ID = t2.IDDostavnica LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID   WHERE artikal=1 AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj , 0 -(Kolicina * (SELECT Kolicina FROM DostavnicaArtikli WHERE ID = DostavnicaNormativ.IDDostavnicaArtikli)) AS Kolicina, 3 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal,1 AS Broji FROM DostavnicaNormativ LEFT OUTER JOIN Dostavnice t1 ON IDDostavnica= t1.ID LEFT OUTER JOIN Partneri t3 ON t1.Partner = t3.ID WHERE Artikal= 1 AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj, 0 - Kolicina AS Kolicin, 4 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, 1 AS Broji FROM DostavniceMalo t1  LEFT OUTER JOIN DostavnicaMaloArtikli t2 ON t1.ID = t2.IDDostavnica LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID   WHERE artikal=1 AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj , 0 -(Kolicina * (SELECT Kolicina FROM DostavnicaMaloArtikli WHERE ID = DostavnicaMaloNormativ.IDDostavnicaArtikli)) AS Kolicina, 4 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal,1 AS Broji FROM DostavnicaMaloNormativ LEFT OUTER JOIN DostavniceMalo t1 ON IDDostavnica= t1.ID LEFT OUTER JOIN Partneri t3 ON t1.Partner = t3.ID WHERE Artikal= 1 AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj, Kolicina , 5 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, 1 as Broji FROM PovratKupcima t1 LEFT OUTER JOIN PovratKupciArtikli t2 ON t1.ID = t2.IDPovrat LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID  WHERE storno = 0 UNION SELECT t1.ID, Datum, Broj, Kolicina, 6 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, 0 AS Broji FROM Narudzbenica t1 LEFT OUTER JOIN NarudzbenicaArtikli t2 ON t1.ID = T2.IDNarudzbenica LEFT OUTER JOIN Partneri t3 ON t1.IDPartner= t3.ID    WHERE storno = 0 UNION SELECT t1.ID, Datum, Broj, Kolicina, 7 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, 1 AS Broji FROM DostavniceDobavljaca t1 LEFT OUTER JOIN  DostavniceDobavljacaArtikli t2 ON t1.ID = t2.IDDostavnica LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID  WHERE storno = 0 UNION SELECT t1.ID, Datum, Broj, Kolicina, 8 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, CASE WHEN (SELECT COUNT(*) FROM DostavniceDobavljaca WHERE IDUFaktura = t1.ID AND storno = 0) > 0 then 0 ELSE 1 END AS Broji   FROM UFakture t1 LEFT OUTER JOIN UFaktureArtikli t2 ON t1.ID = t2.IDUFaktura LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID    WHERE storno = 0 UNION SELECT t1.ID, Datum, Broj, 0 - Kolicina AS Kolicina , 9 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, 1 AS Broji FROM PovratDobavljacima t1 LEFT OUTER JOIN PovratDobavljaciArtikli t2 ON t1.ID = t2.IDPovrat LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID   WHERE storno = 0 UNION SELECT t1.ID, Datum, Broj, KolicinaNova AS Kolicina , 10 AS VrstaDokumenta, NULL AS PartnerNaziv, IDArtikal, 2 AS Broji FROM Inventure t1 LEFT OUTER JOIN InventureArtikli t2 ON t1.ID = t2.IDInventure"
                    ' Orders (6) are listed with Broji 0, and inventories (10) with Broji 2. Their
                    ' quantities are not negated, and inventories have no storno filter.
                    command.ExecuteNonQuery()


                    ' This covers services (artikal = 0) from offers, invoices and delivery
                    ' notes only. Offers always have Broji 0.
                    command.CommandText = "CREATE  VIEW  IF NOT EXISTS ""UslugaDnevnik"" AS SELECT t1.ID AS ID, Datum, Broj, 0-Kolicina AS Kolicina, 0 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, 0 Broji  FROM Ponude t1 LEFT OUTER JOIN PonudaArtikli t2 on t1.ID = t2.IDPonuda LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID  WHERE artikal=0  AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj, 0 - Kolicina AS Kolicina, 1 AS VrstaDokumenta, t3.Naziv AS PartnerNazivr, IDArtikal, CASE WHEN (SELECT COUNT(*) FROM Dostavnice WHERE IDFaktura = t1.ID AND storno = 0) > 0 then 0 ELSE 1 END AS Broji  FROM Fakture t1  LEFT OUTER JOIN FakturaArtikli t2 ON t1.ID = t2.IDFaktura LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID  WHERE artikal=0  AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj, 0- Kolicina AS Kolicina, 2 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, CASE WHEN (SELECT COUNT(*) FROM DostavniceMalo WHERE IDFaktura = t1.ID AND storno = 0) > 0 then 0 ELSE 1 END AS Broji   FROM FaktureMalo t1 LEFT OUTER JOIN FakturaArtikliMalo t2 ON t1.ID = t2.IDFaktura LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID   WHERE artikal=0 AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj, 0 -Kolicina AS Kolicina, 3 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal,1 AS Broji FROM Dostavnice  t1 LEFT OUTER JOIN DostavnicaArtikli t2 ON t1.ID = t2.IDDostavnica LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID   WHERE artikal=0 AND storno = 0 UNION SELECT t1.ID AS ID, Datum, Broj, 0 - Kolicina AS Kolicin, 4 AS VrstaDokumenta, t3.Naziv AS PartnerNaziv, IDArtikal, 1 AS Broji FROM DostavniceMalo t1  LEFT OUTER JOIN DostavnicaMaloArtikli t2 ON t1.ID = t2.IDDostavnica LEFT OUTER JOIN Partneri t3 ON t1.[Partner]= t3.ID   WHERE artikal=0 AND storno = 0 "
                    ' UslugaDnevnik has no DROP before it, so an existing copy keeps its old
                    ' definition. Its invoice part names the partner column PartnerNazivr.
                    command.ExecuteNonQuery()

                    ' The trigger fills in the article's current purchase price on insert, so
                    ' the normative row keeps the price as it was when the document was
                    ' written, not later changes. Rows with Artikal other than 1 keep whatever
                    ' value was inserted.
                    command.CommandText = "CREATE TRIGGER  IF NOT EXISTS ""DostavnicaMaloNormativInsert"" AFTER INSERT ON DostavnicaMaloNormativ WHEN NEW.Artikal = 1  BEGIN UPDATE DostavnicaMaloNormativ set NormativNabCijena=(SELECT NabCijena FROM Artikli WHERE ID = NEW.IDArtikal) WHERE rowid = new.rowid ; END"
                    ' AFTER INSERT triggers fire once per inserted row. The UPDATE finds that row
                    ' through rowid, since these tables have no declared key.
                    command.ExecuteNonQuery()
                    command.CommandText = "CREATE TRIGGER  IF NOT EXISTS ""DostavnicaNormativInsert"" AFTER INSERT ON DostavnicaNormativ WHEN NEW.Artikal = 1  BEGIN UPDATE DostavnicaNormativ set NormativNabCijena=(SELECT NabCijena FROM Artikli WHERE ID = NEW.IDArtikal) WHERE rowid = new.rowid ; END"
                    ' A missing IDArtikal gives a NULL price, because the subquery returns no row.
                    command.ExecuteNonQuery()
                    command.CommandText = "CREATE TRIGGER  IF NOT EXISTS ""FakturaMaloNormativInsert"" AFTER INSERT ON FakturaMaloNormativ WHEN NEW.Artikal = 1  BEGIN UPDATE FakturaMaloNormativ set NormativNabCijena=(SELECT NabCijena FROM Artikli WHERE ID = NEW.IDArtikal) WHERE rowid = new.rowid ; END"
                    ' The retail invoice trigger follows the same rule.
                    command.ExecuteNonQuery()
                    command.CommandText = "CREATE TRIGGER  IF NOT EXISTS ""FakturaNormativInsert"" AFTER INSERT ON FakturaNormativ WHEN NEW.Artikal = 1  BEGIN UPDATE FakturaNormativ set NormativNabCijena=(SELECT NabCijena FROM Artikli WHERE ID = NEW.IDArtikal) WHERE rowid = new.rowid ; END"
                    ' The triggers need their tables to exist, so they come after the
                    ' NormativPravi block that creates them.
                    command.ExecuteNonQuery()

                    ' The index rows are added to the same DataTable that still holds the
                    ' table rows. The Select below filters them by type.
                    command.CommandText = "SELECT name, sql, type FROM SQLITE_MASTER where type='index'"
                    ' The reader variable is reused for a new query. The earlier reader was
                    ' already closed, so the connection is free for it.
                    reader = command.ExecuteReader()

                    With reader
                        Do While .Read()
                            ' Index rows keep a NULL sql for indexes SQLite makes itself, such as
                            ' those for UNIQUE columns. ToString then gives an empty string for
                            ' them.
                            odt.Rows.Add(.Item(0), .Item(1), .Item(2))
                        Loop
                        .Close()
                    End With

                    ' The table rows are still in odt, and filtering by type keeps only the index
                    ' rows.
                    drr = odt.Select("type = 'index'", "naziv")

                    For i = 0 To drr.Length - 1

                        ' sProvjera becomes a space-separated list of every index name and its
                        ' CREATE statement, and each check below is a plain, case-sensitive
                        ' substring test on that list. A name that is the start of a longer
                        ' existing name therefore counts as present. For example,
                        ' "IX_FAKTURA_NORMATIV_1" is found inside "IX_FAKTURA_NORMATIV_1_MALO",
                        ' so once the second index exists the first is never created.
                        sProvjera = sProvjera & " " & drr(i)("naziv").ToString() & " " & drr(i)("sql").ToString()

                    Next


                    slovo = "IX_NORMATIV_PRAVI"
                    ' Each index check follows one pattern: set slovo, test sProvjera, create the
                    ' index when the text is absent. A newly created index is never added to
                    ' sProvjera in this run.
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IX_NORMATIV_PRAVI] ON [NormativPraviArtikli] ([IDNormativ] ASC, [IDArtikal] ASC, [Artikal] ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "idx_AvansRacun"
                    If sProvjera.Contains(slovo) = False Then
                        ' The AvansRacun index covers offer, date and number in that order.
                        command.CommandText = "CREATE INDEX ""idx_AvansRacun"" ON ""AvansRacun"" (""IDPonuda"" ASC, ""Datum"" ASC, ""Broj"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_Fondovi_FondParent"
                    If sProvjera.Contains(slovo) = False Then
                        ' The fund index needs Fondovi. On a database where the fund branch found
                        ' the table, it already exists.
                        command.CommandText = "CREATE INDEX [IX_Fondovi_FondParent] ON [Fondovi] ([IDFondParent] ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_FondoviPrometi_IDFond"
                    If sProvjera.Contains(slovo) = False Then
                        ' Fund movements are indexed by fund.
                        command.CommandText = "CREATE INDEX [IX_FondoviPrometi_IDFond] ON [FondoviPrometi] ([IDFond] ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_Narudzbenica_Datum"
                    If sProvjera.Contains(slovo) = False Then
                        ' Orders are indexed by date and by partner in two separate indexes.
                        command.CommandText = "CREATE INDEX IX_Narudzbenica_Datum ON Narudzbenica (Datum)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_Narudzbenica_IDPartner"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX IX_Narudzbenica_IDPartner ON Narudzbenica (IDPartner)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_NarudzbenicaArtikli_IDNarudzbenica"
                    If sProvjera.Contains(slovo) = False Then
                        ' Order lines are indexed by their order ID.
                        command.CommandText = "CREATE INDEX IX_NarudzbenicaArtikli_IDNarudzbenica ON NarudzbenicaArtikli (IDNarudzbenica)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_Planer_DatumOd"
                    If sProvjera.Contains(slovo) = False Then
                        ' Planner entries get one index on each end of their date range.
                        command.CommandText = "CREATE  INDEX ""IX_Planer_DatumOd"" ON ""Planer"" (""DatumOd"" ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_Planer_DatumDo"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE  INDEX ""IX_Planer_DatumDo"" ON ""Planer"" (""DatumDo"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_UFakturePlacanje_IDUFakture"
                    If sProvjera.Contains(slovo) = False Then
                        ' The three UFakturePlacanje indexes cover invoice ID, date and line
                        ' number.
                        command.CommandText = "CREATE  INDEX ""IX_UFakturePlacanje_IDUFakture"" ON ""UFakturePlacanje"" (""IDUFakture"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_UFakturePlacanje_Datum"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE  INDEX ""IX_UFakturePlacanje_Datum"" ON ""UFakturePlacanje"" (""Datum"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_UFakturePlacanje_rbr"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE  INDEX ""IX_UFakturePlacanje_rbr"" ON ""UFakturePlacanje"" (""rbr"" ASC)"
                        command.ExecuteNonQuery()
                    End If



                    slovo = "IX_FakturePlacanje_Datum"
                    If sProvjera.Contains(slovo) = False Then
                        ' Invoice payments are indexed by date and by invoice.
                        command.CommandText = "CREATE INDEX ""IX_FakturePlacanje_Datum"" ON ""FakturePlacanje"" (""Datum"" ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_FakturePlacanje_IDFakture"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX ""IX_FakturePlacanje_IDFakture"" ON ""FakturePlacanje"" (""IDFakture"" ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_FaktureMaloPlacanje_Datum"
                    If sProvjera.Contains(slovo) = False Then
                        ' Retail invoice payments get the same two indexes.
                        command.CommandText = "CREATE INDEX ""IX_FaktureMaloPlacanje_Datum"" ON ""FaktureMaloPlacanje"" (""Datum"" ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_FaktureMaloPlacanje_IDFakture"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX ""IX_FaktureMaloPlacanje_IDFakture"" ON ""FaktureMaloPlacanje"" (""IDFakture"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_PERIODICNIIZVRSENO_IDPERIODCNI"
                    If sProvjera.Contains(slovo) = False Then
                        ' This index name and the one below it differ in spelling. Each check uses
                        ' the same text as its CREATE, so each is found on later runs.
                        command.CommandText = "CREATE INDEX ""IX_PERIODICNIIZVRSENO_IDPERIODCNI"" ON ""PeriodicniIzvrseno"" (""IDPeriodicni"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_PERIODCINIIZVRSENO_IDDOKUMENT"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX ""IX_PERIODCINIIZVRSENO_IDDOKUMENT"" ON ""PeriodicniIzvrseno"" (""IDDokument"" ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_PERIODICNI_STATUS"
                    If sProvjera.Contains(slovo) = False Then
                        ' Periodic schedules are indexed by status.
                        command.CommandText = "CREATE INDEX ""IX_PERIODICNI_STATUS"" ON ""Periodicni"" (""TrenutniStatus"" ASC)"
                        command.ExecuteNonQuery()
                    End If


                    slovo = "IX_PERIODOSNOVNIARTIKLI_IDARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        ' Periodic lines are indexed by article and by their base row.
                        command.CommandText = "CREATE INDEX ""IX_PERIODOSNOVNIARTIKLI_IDARTIKAL"" ON ""PeriodOsnovniArtikli"" (""IDArtikal"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_PERIODOSNOVNIARTIKLI_IDPERIODOSNOVNI"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX ""IX_PERIODOSNOVNIARTIKLI_IDPERIODOSNOVNI"" ON ""PeriodOsnovniArtikli"" (""IDPeriodOsnovni"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_PERIODOSNOVNI_IDPERIOD"
                    If sProvjera.Contains(slovo) = False Then
                        ' This is a unique index. If two PeriodOsnovni rows already share an
                        ' IDPeriod, creating it fails and the run ends in the Catch.
                        command.CommandText = "CREATE UNIQUE INDEX ""IX_PERIODOSNOVNI_IDPERIOD"" ON ""PeriodOsnovni"" (""IDPeriod"" ASC)"
                        ' The unique index also enforces that only one base row per schedule can
                        ' keep the default IDPeriod of -1.
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_PRODAJARATE_Datum"
                    If sProvjera.Contains(slovo) = False Then
                        ' Instalment sales are indexed by date.
                        command.CommandText = "CREATE INDEX ""IX_PRODAJARATE_Datum"" ON ""ProdajaRate"" (""Datum"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_RATEOSNOVNI_IDProdajaRate"
                    If sProvjera.Contains(slovo) = False Then
                        ' This is unique on IDProdajaRate. Duplicate values stop the upgrade
                        ' here.
                        command.CommandText = "CREATE UNIQUE INDEX ""IX_RATEOSNOVNI_IDProdajaRate"" ON ""RateOsnovni"" (""IDProdajaRate"" ASC)"
                        command.ExecuteNonQuery()
                    End If


                    slovo = "IX_RATEOSNOVNI_IDPartner"
                    If sProvjera.Contains(slovo) = False Then
                        ' RateOsnovni is also indexed by partner, without uniqueness.
                        command.CommandText = "CREATE INDEX ""IX_RATEOSNOVNI_IDPartner"" ON ""RateOsnovni"" (""IDPartner"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_RATE_IDProdajaRate"
                    If sProvjera.Contains(slovo) = False Then
                        ' Instalment rows are indexed by sale.
                        command.CommandText = "CREATE INDEX ""IX_RATE_IDProdajaRate"" ON ""Rate"" (""IDProdajaRate"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_RATEOSNOVNIARTIKLI_IDRateOsnovni"
                    If sProvjera.Contains(slovo) = False Then
                        ' Instalment lines are indexed by base row and by article.
                        command.CommandText = "CREATE INDEX ""IX_RATEOSNOVNIARTIKLI_IDRateOsnovni"" ON ""RateOsnovniArtikli"" (""IDRateOsnovni"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_RATEOSNOVNIARTIKLI_IDArtikal"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX ""IX_RATEOSNOVNIARTIKLI_IDArtikal"" ON ""RateOsnovniArtikli"" (""IDArtikal"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_RATEOSNOVNIARTIKLINORMATIVI_IDRateOSnovniArtikli"
                    If sProvjera.Contains(slovo) = False Then
                        ' The normative rows for instalment lines are indexed on line and article
                        ' together.
                        command.CommandText = "CREATE INDEX ""IX_RATEOSNOVNIARTIKLINORMATIVI_IDRateOSnovniArtikli"" ON ""RateOsnovniArtikliNormativ"" (""IDRateOsnovniArtikli"" ASC, ""IDArtikal"" ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_FAKTURA_NORMATIV_1"
                    If sProvjera.Contains(slovo) = False Then
                        ' Invoice normatives are indexed by line ID.
                        command.CommandText = "CREATE INDEX [IX_FAKTURA_NORMATIV_1] ON [FakturaNormativ] ([IDFakturaArtikli] ASC)"
                        command.ExecuteNonQuery()
                    End If


                    slovo = "IX_FAKTURA_NORMATIV_MALO"
                    If sProvjera.Contains(slovo) = False Then
                        ' The retail invoice normative index covers invoice, article and the
                        ' Artikal flag.
                        command.CommandText = "CREATE INDEX [IX_FAKTURA_NORMATIV_MALO] ON [FakturaMaloNormativ] ([IDFaktura] ASC, [IDArtikal] ASC, [Artikal] ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_FAKTURA_NORMATIV_1_MALO"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IX_FAKTURA_NORMATIV_1_MALO] ON [FakturaMaloNormativ] ([IDFakturaArtikli] ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_DOSTAVNICA_NORMATIV"
                    If sProvjera.Contains(slovo) = False Then
                        ' The wholesale delivery normatives get the composite index and the line
                        ' index.
                        command.CommandText = "CREATE INDEX [IX_DOSTAVNICA_NORMATIV] ON [DostavnicaNormativ] ([IDDostavnica] ASC, [IDArtikal] ASC, [Artikal] ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_DOSTAVNICA_NORMATIV_1"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IX_DOSTAVNICA_NORMATIV_1] ON [DostavnicaNormativ] ([IDDostavnicaArtikli] ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_DOSTAVNICA_NORMATIV_MALO"
                    If sProvjera.Contains(slovo) = False Then
                        ' The retail delivery normatives get the same pair of indexes.
                        command.CommandText = "CREATE INDEX [IX_DOSTAVNICA_NORMATIV_MALO] ON [DostavnicaMaloNormativ] ([IDDostavnica] ASC, [IDArtikal] ASC, [Artikal] ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_DOSTAVNICA_NORMATIV_1_MALO"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IX_DOSTAVNICA_NORMATIV_1_MALO] ON [DostavnicaMaloNormativ] ([IDDostavnicaArtikli] ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_ARTIKLI_NAZIV"
                    If sProvjera.Contains(slovo) = False Then
                        ' Articles are indexed by name.
                        command.CommandText = "CREATE INDEX [IDX_ARTIKLI_NAZIV] ON [Artikli]([Naziv]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_NormativArtikli_Artikal"
                    If sProvjera.Contains(slovo) = False Then
                        ' Normative components are indexed on four separate columns in four
                        ' indexes.
                        command.CommandText = "CREATE INDEX [IX_NormativArtikli_Artikal] ON [NormativArtikli] ([Artikal] ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_NormativArtikli_IDArtikal"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IX_NormativArtikli_IDArtikal] ON [NormativArtikli] ([IDArtikal] ASC)"

                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_NormativArtikli_IDNormativ"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IX_NormativArtikli_IDNormativ] ON [NormativArtikli] ([IDNormativ] ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_NormativArtikli_rbr"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IX_NormativArtikli_rbr] ON [NormativArtikli] ([rbr] ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IX_Normativ_Naziv"
                    If sProvjera.Contains(slovo) = False Then
                        ' Normatives are indexed by name.
                        command.CommandText = "CREATE INDEX [IX_Normativ_Naziv] ON [Normativ] ([Naziv] ASC)"

                        command.ExecuteNonQuery()
                    End If
                    slovo = "IX_Normativ_Sifra"
                    If sProvjera.Contains(slovo) = False Then
                        ' Normativ.Sifra is unique. A duplicate code makes this CREATE fail and
                        ' ends the run in the Catch.
                        command.CommandText = "CREATE UNIQUE INDEX [IX_Normativ_Sifra] ON [Normativ] ([Sifra] ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_ZIRACPROMET_IDZIRAC"
                    If sProvjera.Contains(slovo) = False Then
                        ' Bank movements are indexed by account and by date.
                        command.CommandText = "CREATE INDEX [IDX_ZIRACPROMET_IDZIRAC] ON [ZiracPromet]([IDZirac]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_ZIRACPROMET_DATUM"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_ZIRACPROMET_DATUM] ON [ZiracPromet]([Datum]  ASC)"
                        command.ExecuteNonQuery()
                    End If


                    slovo = "IDX_FAKTURE_STORNO"
                    If sProvjera.Contains(slovo) = False Then
                        ' Invoices are indexed by storno and by partner here, and by number and
                        ' date further down.
                        command.CommandText = "CREATE INDEX [IDX_FAKTURE_STORNO] ON [Fakture]([storno]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTURE_PARTNER"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURE_PARTNER] ON [Fakture]([Partner]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_PONUDADOSTAVNICE_IDPONUDA"
                    If sProvjera.Contains(slovo) = False Then
                        ' The two link tables are indexed on both of their ID columns.
                        command.CommandText = "CREATE INDEX [IDX_PONUDADOSTAVNICE_IDPONUDA] ON [PonudaDostavnice]([IDPonuda]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_PONUDADOSTAVNICE_IDDOSTAVNICA"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_PONUDADOSTAVNICE_IDDOSTAVNICA] ON [PonudaDostavnice]([IDDostavnica]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTURAMALODOSTAVNICE_IDFaktura"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURAMALODOSTAVNICE_IDFaktura] ON [FakturaMaloDostavnice]([IDFaktura]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTURAMALODOSTAVNICE_IDDostavnica"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURAMALODOSTAVNICE_IDDostavnica] ON [FakturaMaloDostavnice]([IDDostavnica]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTURADOSTAVNICE_IDFaktura"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURADOSTAVNICE_IDFaktura] ON [FakturaDostavnice]([IDFaktura]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTURADOSTAVNICE_IDDostavnica"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURADOSTAVNICE_IDDostavnica] ON [FakturaDostavnice]([IDDostavnica]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_ARTIKLI_SIFRA"
                    If sProvjera.Contains(slovo) = False Then
                        ' The non-unique form lets several articles share a code. The relinks by
                        ' code above depend on that.
                        command.CommandText = "CREATE INDEX [IDX_ARTIKLI_SIFRA] ON [Artikli]([Sifra]  ASC)"

                        command.ExecuteNonQuery()
                    Else
                        ' The search text is the exact quoted CREATE UNIQUE statement, so only a
                        ' unique index written in exactly that form is replaced by the plain one.
                        slovo = "CREATE UNIQUE INDEX ""IDX_ARTIKLI_SIFRA"" ON ""Artikli"" (""Sifra"" ASC)"
                        If sProvjera.Contains(slovo) = True Then
                            command.CommandText = "DROP index ""IDX_ARTIKLI_SIFRA"""
                            command.ExecuteNonQuery()
                            command.CommandText = "CREATE INDEX [IDX_ARTIKLI_SIFRA] ON [Artikli]([Sifra]  ASC)"
                            command.ExecuteNonQuery()
                        End If
                    End If

                    slovo = "IDX_USLUGE_SIFRA"
                    If sProvjera.Contains(slovo) = False Then
                        ' Services get a non-unique code index.
                        command.CommandText = "CREATE INDEX [IDX_USLUGE_SIFRA] ON [Usluge]([Sifra]  ASC)"

                        command.ExecuteNonQuery()
                    Else
                        ' This exact-text test decides whether the existing IDX_USLUGE_SIFRA is
                        ' dropped and recreated as non-unique.
                        slovo = "CREATE UNIQUE INDEX ""IDX_USLUGE_SIFRA"" ON ""Artikli"" (""Sifra"" ASC)"
                        If sProvjera.Contains(slovo) = True Then
                            command.CommandText = "DROP index ""IDX_USLUGE_SIFRA"""
                            command.ExecuteNonQuery()
                            command.CommandText = "CREATE INDEX [IDX_USLUGE_SIFRA] ON [Usluge]([Sifra]  ASC)"
                            command.ExecuteNonQuery()
                        End If
                    End If
                    slovo = "IDX_FAKTURAARTIKLIMALO_ARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        ' Retail invoice lines are indexed on artikal, IDArtikal, IDFaktura, rbr
                        ' and Sifra, each in its own index.
                        command.CommandText = "CREATE INDEX [IDX_FAKTURAARTIKLIMALO_ARTIKAL] ON [FakturaArtikliMalo]([artikal]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTURAARTIKLIMALO_IDARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURAARTIKLIMALO_IDARTIKAL] ON [FakturaArtikliMalo]([IDArtikal]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTURAARTIKLIMALO_IDFAKTURA"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURAARTIKLIMALO_IDFAKTURA] ON [FakturaArtikliMalo]([IDFaktura]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTURAARTIKLIMALO_RBR"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURAARTIKLIMALO_RBR] ON [FakturaArtikliMalo]([rbr]  ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_FAKTURAARTIKLIMALO_SIFRA"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURAARTIKLIMALO_SIFRA] ON [FakturaArtikliMalo]([Sifra]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_FAKTURAARTIKLI_IDARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        ' Invoice lines are indexed by article, invoice and code.
                        command.CommandText = "CREATE INDEX [IDX_FAKTURAARTIKLI_IDARTIKAL] ON [FakturaArtikli]([IDArtikal]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_FAKTURAARTIKLI_IDFAKTURA"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURAARTIKLI_IDFAKTURA] ON [FakturaArtikli]([IDFaktura]  ASC)"
                        command.ExecuteNonQuery()
                    End If


                    slovo = "IDX_FAKTURAARTIKLI_SIFRA"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURAARTIKLI_SIFRA] ON [FakturaArtikli]([Sifra]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_DOSTAVNICAARTIKLI_IDARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        ' Wholesale delivery lines are indexed by article, delivery note and code.
                        command.CommandText = "CREATE INDEX [IDX_DOSTAVNICAARTIKLI_IDARTIKAL] ON [DostavnicaArtikli]([IDArtikal]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_DOSTAVNICAARTIKLI_IDDOSTAVNICA"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_DOSTAVNICAARTIKLI_IDDOSTAVNICA] ON [DostavnicaArtikli]([IDDostavnica]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_DOSTAVNICAARTIKLI_SIFRA"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_DOSTAVNICAARTIKLI_SIFRA] ON [DostavnicaArtikli]([Sifra]  ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_DOSTAVNICE_BROJ"
                    If sProvjera.Contains(slovo) = False Then
                        ' Wholesale delivery notes are indexed by number and date.
                        command.CommandText = "CREATE INDEX [IDX_DOSTAVNICE_BROJ] ON [Dostavnice]([Broj]  ASC)"

                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_DOSTAVNICE_DATUM"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_DOSTAVNICE_DATUM] ON [Dostavnice]([Datum]  ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_FAKTUREMALO_PARTNER"
                    If sProvjera.Contains(slovo) = False Then
                        ' Retail invoices are indexed by partner, number, date and storno.
                        command.CommandText = "CREATE INDEX [IDX_FAKTUREMALO_PARTNER] ON [FaktureMalo]([Partner]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTUREMALO_BROJ"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTUREMALO_BROJ] ON [FaktureMalo]([Broj]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTUREMALO_DATUM"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTUREMALO_DATUM] ON [FaktureMalo]([Datum]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTUREMALO_STORNO"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTUREMALO_STORNO] ON [FaktureMalo]([storno]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_FAKTURE_BROJ"
                    If sProvjera.Contains(slovo) = False Then
                        ' Invoices are also indexed by number and date.
                        command.CommandText = "CREATE INDEX [IDX_FAKTURE_BROJ] ON [Fakture]([Broj]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_FAKTURE_DATUM"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_FAKTURE_DATUM] ON [Fakture]([Datum]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_GRUPE_NAZIV"
                    If sProvjera.Contains(slovo) = False Then
                        ' This is unique on Grupe.Naziv. Duplicate group names make the
                        ' statement fail and end the run.
                        command.CommandText = "CREATE UNIQUE INDEX [IDX_GRUPE_NAZIV] ON [Grupe]([Naziv]  ASC)"
                        ' This creates an index on Grupe, a table that no step in this code
                        ' creates.
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_GRUPE_MJERE"
                    If sProvjera.Contains(slovo) = False Then
                        ' The unique index on Mjere.Naziv fails on duplicate unit names.
                        command.CommandText = "CREATE UNIQUE INDEX [IDX_GRUPE_MJERE] ON [Mjere]([Naziv]  ASC)"
                        ' The name IDX_GRUPE_MJERE belongs to an index on Mjere, not on Grupe.
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_PARTNERI_NAZIV"

                    ' IDX_PARTNERI_NAZIV is dropped on every run where it is found, and
                    ' nothing recreates it.
                    If sProvjera.Contains(slovo) = True Then
                        ' Only the exact name is dropped. Because the test is a substring test,
                        ' the drop would also be tried if the name appeared only inside other
                        ' text.
                        command.CommandText = "DROP index ""IDX_PARTNERI_NAZIV"""
                        command.ExecuteNonQuery()

                    End If


                    slovo = "IDX_PONUDAARTIKLI_ARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        ' Offer lines get indexes on artikal, IDArtikal, IDPonuda, rbr and Sifra.
                        command.CommandText = "CREATE INDEX [IDX_PONUDAARTIKLI_ARTIKAL] ON [PonudaArtikli]([artikal]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_PONUDAARTIKLI_IDARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_PONUDAARTIKLI_IDARTIKAL] ON [PonudaArtikli]([IDArtikal]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_PONUDAARTIKLI_IDPONUDA"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_PONUDAARTIKLI_IDPONUDA] ON [PonudaArtikli]([IDPonuda]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_PONUDAARTIKLI_RBR"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_PONUDAARTIKLI_RBR] ON [PonudaArtikli]([rbr]  ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_PONUDAARTIKLI_SIFRA"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_PONUDAARTIKLI_SIFRA] ON [PonudaArtikli]([Sifra]  ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_PONUDE_DATUM"
                    If sProvjera.Contains(slovo) = False Then
                        ' Offers are indexed by date, partner, storno and number.
                        command.CommandText = "CREATE INDEX [IDX_PONUDE_DATUM] ON [Ponude]([Datum]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_PONUDE_PARTNER"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_PONUDE_PARTNER] ON [Ponude]([Partner]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_PONUDE_STORNO"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_PONUDE_STORNO] ON [Ponude]([storno]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_PONUDE_BROJ"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_PONUDE_BROJ] ON [Ponude]([Broj]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATDOBAVLJACIARTIKLI_IDARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        ' Supplier return lines are indexed by article, return and line number.
                        command.CommandText = "CREATE INDEX [IDX_POVRATDOBAVLJACIARTIKLI_IDARTIKAL] ON [PovratDobavljaciArtikli]([IDArtikal]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATDOBAVLJACIARTIKLI_IDPOVRAT"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_POVRATDOBAVLJACIARTIKLI_IDPOVRAT] ON [PovratDobavljaciArtikli]([IDPovrat]  ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATDOBAVLJACIARTIKLI_RBR"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_POVRATDOBAVLJACIARTIKLI_RBR] ON [PovratDobavljaciArtikli]([rbr]  ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATDOBAVLJACIMA_BROJ"
                    If sProvjera.Contains(slovo) = False Then
                        ' Supplier returns are indexed by number, date, partner and storno.
                        command.CommandText = "CREATE INDEX [IDX_POVRATDOBAVLJACIMA_BROJ] ON [PovratDobavljacima]([Broj]  ASC)"

                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATDOBAVLJACIMA_DATUM"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_POVRATDOBAVLJACIMA_DATUM] ON [PovratDobavljacima]([Datum]  ASC)"

                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_POVRATDOBAVLJACIMA_PARTNER"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_POVRATDOBAVLJACIMA_PARTNER] ON [PovratDobavljacima]([Partner]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_POVRATDOBAVLJACIMA_STORNO"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_POVRATDOBAVLJACIMA_STORNO] ON [PovratDobavljacima]([storno]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATKUPCIARTIKLI_IDARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        ' Customer return lines get the same three indexes as supplier return
                        ' lines.
                        command.CommandText = "CREATE INDEX [IDX_POVRATKUPCIARTIKLI_IDARTIKAL] ON [PovratKupciArtikli]([IDArtikal]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATKUPCIARTIKLI_IDPOVRAT"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_POVRATKUPCIARTIKLI_IDPOVRAT] ON [PovratKupciArtikli]([IDPovrat]  ASC)"

                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_POVRATKUPCIARTIKLI_RBR"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_POVRATKUPCIARTIKLI_RBR] ON [PovratKupciArtikli]([rbr]  ASC)"


                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATKUPCIMA_BROJ"
                    If sProvjera.Contains(slovo) = False Then
                        ' Customer returns are indexed by number, date, partner and storno.
                        command.CommandText = "CREATE INDEX [IDX_POVRATKUPCIMA_BROJ] ON [PovratKupcima]([Broj]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATKUPCIMA_DATUM"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_POVRATKUPCIMA_DATUM] ON [PovratKupcima]([Datum]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATKUPCIMA_PARTNER"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_POVRATKUPCIMA_PARTNER] ON [PovratKupcima]([Partner]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_POVRATKUPCIMA_STORNO"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_POVRATKUPCIMA_STORNO] ON [PovratKupcima]([storno]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_UFAKTUREARTIKLI_IDARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        ' Incoming invoice lines are indexed by article, invoice, line number and
                        ' artikal.
                        command.CommandText = "CREATE INDEX [IDX_UFAKTUREARTIKLI_IDARTIKAL] ON [UFaktureArtikli]([IDArtikal]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_UFAKTUREARTIKLI_IDUFAKTURA"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_UFAKTUREARTIKLI_IDUFAKTURA] ON [UFaktureArtikli]([IDUFaktura]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_UFAKTUREARTIKLI_RBR"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_UFAKTUREARTIKLI_RBR] ON [UFaktureArtikli]([rbr]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_UFAKTUREARTIKLI_ARTIKAL"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_UFAKTUREARTIKLI_ARTIKAL] ON [UFaktureArtikli]([artikal]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_UFAKTURE_BROJ"
                    If sProvjera.Contains(slovo) = False Then
                        ' Incoming invoices are indexed by number, date, partner and storno.
                        command.CommandText = "CREATE INDEX [IDX_UFAKTURE_BROJ] ON [UFakture]([Broj]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_UFAKTURE_DATUM"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_UFAKTURE_DATUM] ON [UFakture]([Datum]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_UFAKTURE_PARTNER"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_UFAKTURE_PARTNER] ON [UFakture]([Partner]  ASC)"
                        command.ExecuteNonQuery()
                    End If
                    slovo = "IDX_UFAKTURE_STORNO"
                    If sProvjera.Contains(slovo) = False Then
                        command.CommandText = "CREATE INDEX [IDX_UFAKTURE_STORNO] ON [UFakture]([storno]  ASC)"
                        command.ExecuteNonQuery()
                    End If

                    slovo = "IDX_USLUGE_NAZIV"
                    If sProvjera.Contains(slovo) = False Then
                        ' Services are indexed by name.
                        command.CommandText = "CREATE INDEX [IDX_USLUGE_NAZIV] ON [Usluge]([Naziv]  ASC)"
                        command.ExecuteNonQuery()

                    End If

                    ' The flag is False only when DostavniceDobavljaca was created earlier in
                    ' this run. These indexes, including the unique one on Valute.Sifra, are
                    ' therefore added only on such databases.
                    If PostojeDobavljaciDostavnice = False Then


                        slovo = "IDX_DOSTAVNICEDOBAVLJACAARTIKLI_IDARTIKAL"
                        If sProvjera.Contains(slovo) = False Then
                            ' These supplier delivery indexes are created only on the run that
                            ' creates the two tables, so databases that had the tables before get
                            ' none of them from here.
                            command.CommandText = "CREATE INDEX [IDX_DOSTAVNICEDOBAVLJACAARTIKLI_IDARTIKAL] ON [DostavniceDobavljacaArtikli]([IDArtikal]  ASC)"
                            command.ExecuteNonQuery()
                        End If

                        slovo = "IDX_DOSTAVNICEDOBAVLJACAARTIKLI_IDDOSTAVNICA"
                        If sProvjera.Contains(slovo) = False Then
                            command.CommandText = "CREATE INDEX [IDX_DOSTAVNICEDOBAVLJACAARTIKLI_IDDOSTAVNICA] ON [DostavniceDobavljacaArtikli]([IDDostavnica]  ASC)"
                            command.ExecuteNonQuery()
                        End If
                        slovo = "IDX_DOSTAVNICEDOBAVLJACAARTIKLI_RBR"
                        If sProvjera.Contains(slovo) = False Then
                            command.CommandText = "CREATE INDEX [IDX_DOSTAVNICEDOBAVLJACAARTIKLI_RBR] ON [DostavniceDobavljacaArtikli]([rbr]  ASC)"
                            command.ExecuteNonQuery()
                        End If

                        slovo = "IDX_DOSTAVNICEDOBAVLJACA_BROJ"
                        If sProvjera.Contains(slovo) = False Then
                            ' Supplier delivery notes are indexed by number, date, partner and
                            ' storno.
                            command.CommandText = "CREATE INDEX [IDX_DOSTAVNICEDOBAVLJACA_BROJ] ON [DostavniceDobavljaca]([Broj]  ASC)"
                            command.ExecuteNonQuery()
                        End If

                        slovo = "IDX_DOSTAVNICEDOBAVLJACA_DATUM"
                        If sProvjera.Contains(slovo) = False Then
                            command.CommandText = "CREATE INDEX [IDX_DOSTAVNICEDOBAVLJACA_DATUM] ON [DostavniceDobavljaca]([Datum]  ASC)"
                            command.ExecuteNonQuery()
                        End If
                        slovo = "IDX_DOSTAVNICEDOBAVLJACA_PARTNER"
                        If sProvjera.Contains(slovo) = False Then
                            command.CommandText = "CREATE INDEX [IDX_DOSTAVNICEDOBAVLJACA_PARTNER] ON [DostavniceDobavljaca]([Partner]  ASC)"
                            command.ExecuteNonQuery()
                        End If
                        slovo = "IDX_DOSTAVNICEDOBAVLJACA_STORNO"
                        If sProvjera.Contains(slovo) = False Then
                            command.CommandText = "CREATE INDEX [IDX_DOSTAVNICEDOBAVLJACA_STORNO] ON [DostavniceDobavljaca]([storno]  ASC)"
                            command.ExecuteNonQuery()
                        End If
                        slovo = "IDX_VALUTE_SIFRA"
                        If sProvjera.Contains(slovo) = False Then
                            ' The unique index on Valute.Sifra fails if the same code was
                            ' stored twice.
                            command.CommandText = "CREATE UNIQUE INDEX [IDX_VALUTE_SIFRA] ON [Valute]([Sifra]  ASC)"
                            command.ExecuteNonQuery()
                        End If

                    End If


                    ' This fills in the reverse link of a cancellation pair. A row with storno
                    ' > 0, no StornoREF of its own, and another row pointing at it takes that
                    ' other row's ID. Example: row 10 is cancelled and has StornoREF NULL, and
                    ' row 15 has StornoREF = 10, so row 10 gets StornoREF = 15. Rows that are
                    ' already linked are left untouched, so rerunning changes nothing.
                    command.CommandText = "UPDATE Fakture SET StornoREF = (SELECT T1.[ID] FROM [Fakture] T1 where T1.StornoREF = Fakture.ID) WHERE StornoREF IS NULL AND ID IN (SELECT StornoREF FROM Fakture WHERE StornoREF IS NOT NULL) AND storno > 0"
                    ' The ID IN (…) condition limits the UPDATE to rows that some other row points
                    ' at, so the subquery never yields NULL for a row it changes.
                    command.ExecuteNonQuery()
                    ' This works on the statement just run, so every "Fakture" in it (table
                    ' name, [Fakture] alias source and Fakture.ID) becomes "FaktureMalo". The
                    ' original text never contains "FaktureMalo", so nothing is replaced
                    ' twice.
                    command.CommandText = command.CommandText.Replace("Fakture", "FaktureMalo")
                    ' The replacement turns the table name in all three places, and the statement
                    ' then runs on retail invoices.
                    command.ExecuteNonQuery()
                    ' This depends on the previous Replace having produced the FaktureMalo
                    ' text. Running it against the original Fakture statement would change
                    ' nothing.
                    command.CommandText = command.CommandText.Replace("FaktureMalo", "AvansRacun")
                    ' AvansRacun has its own storno column named Storno. SQLite matches column
                    ' names without regard to case, so the condition still finds it.
                    command.ExecuteNonQuery()


                    ' putdodir is Nothing when this constructor was given an explicit
                    ' _FilePath.
                    Call Promijene(Me.putdodir, command)

                    ' ProvijeraAvansi also runs on the open connection, after all schema changes
                    ' and before VACUUM.
                    Call ProvijeraAvansi(command)

                    ' VACUUM runs last so the file is compacted after all drops and rebuilds.
                    ' It needs the reader above to be closed, which it is.
                    command.CommandText = "VACUUM"
                    ' VACUUM cannot run inside an open transaction. It rebuilds the whole file, so
                    ' it can take a while on a large database.
                    command.ExecuteNonQuery()


                Catch ex As Exception

                    ' Any error ends the main-database pass with a message box and returns.
                    ' The language database is then not touched, and the caller gets no
                    ' exception.
                    MsgBox(ex.Message & vbCrLf & "P=" & cnString)

                    ' Return leaves the constructor at once. Finally still closes the connection,
                    ' and Using then disposes it.
                    Return


                Finally

                    ' Finally closes the connection on success as well, so the language pass can
                    ' reopen it with another connection string.
                    connection.Close()

                End Try

                ' The language database is read from the base folder even when Baza.db is in a
                ' per-firm subfolder, so all firms share it. It is skipped when an explicit
                ' _FilePath was given or the file does not exist.
                If _FilePath Is Nothing AndAlso File.Exists(Me.putdodir & "\Jezici.sqlite") Then
                    ' The language file path uses putdodir, which is set only when no _FilePath
                    ' was given. The condition above guarantees that here.
                    cnString = "Data Source=" & Me.putdodir & "\Jezici.sqlite;Version=3;New=False;Compress=True;"
                    Dim command As SQLiteCommand
                    Dim odt As DataTable
                    Dim slovo As String
                    ' iznosibroj and PostojeSucelje start False, like the flags in the main pass,
                    ' and the table scan sets them.
                    Dim iznosibroj As Boolean
                    Dim PostojeSucelje As Boolean
                    Dim drr As DataRow()
                    ' obj carries each COUNT result, and the same variable is reused for every
                    ' check.
                    Dim obj As Object
                    Dim i As Integer

                    ' The reader is declared again here, separate from the one in the main pass.
                    Dim reader As SQLiteDataReader


                    Try

                        ' The connection closed in Finally is reused here with a new
                        ' connection string, inside the same Using block.
                        connection.ConnectionString = cnString
                        ' Setting ConnectionString is allowed only while the connection is closed,
                        ' which the Finally above ensures.
                        connection.Open()
                        ' Tables and indexes are read in one query here and separated later
                        ' with DataTable.Select.
                        command = New SQLiteCommand("SELECT name, sql, type FROM SQLITE_MASTER where type='table' OR type='index'", connection)

                        ' The reader must be closed before the ALTERs in the loop below, just as
                        ' in the main pass.
                        reader = command.ExecuteReader()

                        'Create a new DataTable.
                        odt = New DataTable()

                        'Add three columns to the DataTable.
                        odt.Columns.Add("naziv", GetType(String))
                        odt.Columns.Add("sql", GetType(String))
                        odt.Columns.Add("type", GetType(String))

                        With reader
                            Do While .Read()
                                ' Table and index rows both go into odt from this one query.
                                odt.Rows.Add(.Item(0), .Item(1), .Item(2))
                            Loop
                            .Close()
                        End With

                        ' Only table rows go into this loop. The index rows are picked out later
                        ' from the same DataTable.
                        drr = odt.Select("type = 'table'", "naziv")
                        ' obj starts as Nothing, so the count checks depend only on what
                        ' ExecuteScalar returns.
                        obj = Nothing

                        For i = 0 To drr.Length - 1

                            Select Case drr(i)(0).ToString()
                                Case "IznosiBroj"
                                    ' Only the flag is set. When it stays False, the block after
                                    ' the loop creates IznosiBroj and IznosiGrupe.
                                    iznosibroj = True
                                ' This branch both extends Jezici and seeds the Rijeci labels,
                                ' so a database without a Jezici table gets no labels.
                                Case "Jezici"
                                    ' GID is added with -1 for every language; only the row
                                    ' named 'Hrvatski' gets 17.
                                    If Not drr(i)(1).ToString().Contains("GID") Then
                                        command.CommandText = "ALTER TABLE ""Jezici"" ADD ""GID"" INTEGER DEFAULT -1"
                                        ' The default -1 fills every existing language, and the
                                        ' UPDATE below then gives 17 to the row named Hrvatski.
                                        command.ExecuteNonQuery()
                                        command.CommandText = "UPDATE Jezici SET GID = 17 WHERE Naziv='Hrvatski'"
                                        command.ExecuteNonQuery()
                                    End If

                                    If Not drr(i)(1).ToString().Contains("Veznik") Then
                                        ' Veznik is NOT NULL with an empty default, so every
                                        ' language has '' until the two UPDATEs below give it 'i'
                                        ' or 'and'.
                                        command.CommandText = "ALTER TABLE ""Jezici"" ADD ""Veznik"" TEXT NOT NULL DEFAULT ''"
                                        command.ExecuteNonQuery()
                                        ' This relies on GID existing, which the branch above
                                        ' ensures within the same case. Languages matched by
                                        ' name or GID get 'i', and all others get 'and'.
                                        command.CommandText = "UPDATE Jezici SET Veznik = 'i' WHERE Naziv IN ('Hrvatski' ,'Srpski', 'Bosanski','Makedonski', 'Slovenski') OR GID IN (17, 68, 51,72)"
                                        command.ExecuteNonQuery()

                                        ' A language with NULL Naziv or NULL GID matches neither
                                        ' UPDATE, because NOT IN against NULL is not true, so it
                                        ' keeps ''.
                                        command.CommandText = "UPDATE Jezici SET Veznik = 'and' WHERE Naziv NOT IN ('Hrvatski' ,'Srpski', 'Bosanski','Makedonski', 'Slovenski') AND GID NOT IN (17, 68, 51,72)"
                                        command.ExecuteNonQuery()

                                    End If


                                    ' COUNT(*) never returns NULL; the IFNULL only keeps the
                                    ' result a number. Labels are seeded only when at least
                                    ' one language exists.
                                    command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Jezici),0)"
                                    ' The count is run after any ALTERs above, on each run, so the
                                    ' label seeding is tried every time the Jezici table is seen.
                                    obj = command.ExecuteScalar()

                                    If Not obj Is Nothing AndAlso Not obj.Equals(DBNull.Value) Then
                                        ' Any failure in this seeding block is swallowed. The
                                        ' remaining labels are skipped, and the table scan
                                        ' continues with the next table.
                                        Try

                                            ' With no languages, the INSERT…SELECT statements
                                            ' would add nothing, so the block is skipped.
                                            If CInt(obj) > 0 Then

                                                ' A label is seeded only when no language has a row
                                                ' for that key. A language added later gets no row
                                                ' from here, and every language gets the same
                                                ' default text.
                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'DatumIsporuke'),0)"
                                                ' Each label key follows the same pattern: count the
                                                ' rows with that Sta, and insert one row per
                                                ' language when the count is 0.
                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' One row goes in for every language with the same
                                                    ' Croatian text. For example, three languages give
                                                    ' three rows with Sta 'DatumIsporuke'.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'DatumIsporuke', 'Datum isporuke :' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If
                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'BrojPonude'),0)"

                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' BrojPonude is seeded the same way when no row has
                                                    ' that key.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'BrojPonude', 'PONUDA br. ' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If

                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'DevizniRacun'),0)"

                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' DevizniRacun is seeded with the same text for
                                                    ' every language.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'DevizniRacun', 'Dev.rčn. : ' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If

                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'BrojRacuna'),0)"

                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' BrojRacuna is seeded when missing.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'BrojRacuna', 'RAČUN br. ' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If

                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'ZiroRacun'),0)"

                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' ZiroRacun is seeded when missing.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'ZiroRacun', 'ž.r. ' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If

                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'OIB_TEXT'),0)"

                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' OIB_TEXT is seeded when missing.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'OIB_TEXT', 'OIB : ' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If

                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'SWIFT_TEXT'),0)"

                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' SWIFT_TEXT is seeded when missing.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'SWIFT_TEXT', 'SWIFT : ' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If

                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'IBAN_TEXT'),0)"

                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' IBAN_TEXT is seeded when missing.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'IBAN_TEXT', 'IBAN : ' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If


                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'VALUTA_TEXT'),0)"

                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' VALUTA_TEXT is seeded when missing.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'VALUTA_TEXT', 'Valuta : ' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If


                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'TECAJ_TEXT'),0)"

                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' TECAJ_TEXT is seeded when missing.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'TECAJ_TEXT', 'Tečaj   : ' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If


                                                command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Rijeci WHERE Sta = 'KataloskiBroj'),0)"

                                                obj = command.ExecuteScalar()

                                                If CInt(obj) = 0 Then
                                                    ' KataloskiBroj is the last label in this block. A
                                                    ' failure before it skips it until the next run.
                                                    command.CommandText = "INSERT INTO Rijeci (IDJezik, Sta, Vrijednost) SELECT ID, 'KataloskiBroj', 'Kat.br.' FROM Jezici"
                                                    command.ExecuteNonQuery()
                                                End If

                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If

                                Case "Sucelje"
                                    ' Sucelje only sets its flag. It has no columns added here.
                                    PostojeSucelje = True

                            End Select
                        Next

                        ' Both number tables are created and seeded only on the run that finds
                        ' IznosiBroj missing.
                        If iznosibroj = False Then

                            ' IznosiBroj holds number words per language and number, with a
                            ' separate form for thousands, millions and billions.
                            command.CommandText = "CREATE TABLE ""IznosiBroj"" (""IDJezik"" INTEGER NOT NULL , ""Broj"" INTEGER NOT NULL , ""Jedinicno"" TEXT NOT NULL , ""Tisuca"" TEXT NOT NULL , ""Milion"" TEXT NOT NULL , ""Milijarda"" TEXT NOT NULL )"
                            command.ExecuteNonQuery()

                            ' IDJezik is UNIQUE in IznosiGrupe, so each language has one row of
                            ' group words.
                            command.CommandText = "CREATE TABLE ""IznosiGrupe"" (""IDJezik"" INTEGER NOT NULL  UNIQUE , ""Sto"" TEXT NOT NULL , ""StoM"" TEXT NOT NULL , ""Tisuca"" TEXT NOT NULL , ""TisucaM"" TEXT NOT NULL , ""Milion"" TEXT NOT NULL , ""MilionM"" TEXT NOT NULL , ""Milijarda"" TEXT NOT NULL , ""MilijardaM"" TEXT NOT NULL )"
                            command.ExecuteNonQuery()

                            command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM Jezici),0)"
                            ' This count decides whether any seed rows can be made. A Jezici table
                            ' that is missing raises here, and the outer Catch ends the language
                            ' pass.
                            obj = command.ExecuteScalar()

                            If Not obj Is Nothing AndAlso Not obj.Equals(DBNull.Value) Then
                                Try
                                    If CInt(obj) > 0 Then

                                        command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM IznosiGrupe),0)"
                                        ' The group words are seeded only into an empty table.
                                        obj = command.ExecuteScalar()

                                        ' Group words are seeded only when IznosiGrupe is
                                        ' empty. After any partial run the table is no longer
                                        ' empty, so the missing languages are not filled in
                                        ' later.
                                        If CInt(obj) = 0 Then


                                            ' IDJezik is UNIQUE in IznosiGrupe. A language
                                            ' matched by two of these filters, for example by
                                            ' Naziv in one and by GID in another, keeps the
                                            ' words of the first filter that matches it.
                                            command.CommandText = "INSERT INTO IznosiGrupe (IDJezik, Sto, StoM, Tisuca,TisucaM, Milion,MilionM, Milijarda, MilijardaM) SELECT ID, 'sto', 'stotine', 'tisuća', 'tisuće', 'milijun', 'milijuna', 'milijarda', 'milijarde' FROM Jezici WHERE Naziv ='Hrvatski' OR GID =17"
                                            ' The first insert is a plain INSERT. The table is
                                            ' empty, so no language can collide with a row that is
                                            ' already there.
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT OR IGNORE INTO IznosiGrupe (IDJezik, Sto, StoM, Tisuca,TisucaM, Milion,MilionM, Milijarda, MilijardaM) SELECT ID, 'sto', 'stotine', 'hiljada', 'hiljade', 'milijun', 'milijuna', 'milijarda', 'milijarde' FROM Jezici WHERE Naziv ='Srpski' OR GID =68"
                                            ' INSERT OR IGNORE skips languages that already got a
                                            ' row from the filter above.
                                            command.ExecuteNonQuery()


                                            command.CommandText = "INSERT OR IGNORE INTO IznosiGrupe (IDJezik, Sto, StoM, Tisuca,TisucaM, Milion,MilionM, Milijarda, MilijardaM) SELECT ID, 'sto', 'stotine', 'tisoč', 'tisoče', 'milijon', 'milijonov', 'milijard', 'milijard' FROM Jezici WHERE Naziv = 'Slovenski' OR GID =72"
                                            ' The Slovenian forms go in under the same ignore
                                            ' rule.
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT OR IGNORE INTO IznosiGrupe (IDJezik, Sto, StoM, Tisuca,TisucaM, Milion,MilionM, Milijarda, MilijardaM) SELECT ID, 'hundred', 'hundred', 'thousand', 'thousand', 'million', 'millions', 'billion', 'billions' FROM Jezici WHERE Naziv = 'Engleski' OR Naziv='English' OR GID =22"
                                            ' English is matched by either of two names or by GID
                                            ' 22.
                                            command.ExecuteNonQuery()

                                            ' Every language not matched above gets the same
                                            ' word forms as the first insert.
                                            command.CommandText = "INSERT INTO IznosiGrupe (IDJezik, Sto, StoM, Tisuca,TisucaM, Milion,MilionM, Milijarda, MilijardaM) SELECT ID, 'sto', 'stotine', 'tisuća', 'tisuće', 'milijun', 'milijuna', 'milijarda', 'milijarde' FROM Jezici WHERE Naziv NOT IN ('Hrvatski' ,'Srpski', 'Slovenski','Engleski','English') AND GID NOT IN (17, 22, 68, 72)"

                                            ' This plain INSERT cannot collide, because the NOT IN
                                            ' filters exclude every language the four inserts
                                            ' above could have matched.
                                            command.ExecuteNonQuery()

                                        End If


                                        command.CommandText = "SELECT IFNULL((SELECT COUNT(*) FROM IznosiBroj),0)"

                                        ' The number words are seeded only into an empty table,
                                        ' just as the group words are.
                                        obj = command.ExecuteScalar()

                                        ' Number words 1 to 19, the tens and the hundreds go
                                        ' in for every language with the same words. Only
                                        ' languages present when the table is first created
                                        ' get rows.
                                        If CInt(obj) = 0 Then
                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 1, 'jedan', 'jedna', 'jedan', 'jedna' FROM Jezici"
                                            ' Each INSERT gives one row per language for one
                                            ' number. Thirty-seven such statements cover 1–20, the
                                            ' tens 30–90 and the hundreds 100–900.
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 2, 'dva', 'dvije', 'dva', 'dvije' FROM Jezici"
                                            ' For 2, the Tisuca and Milijarda columns use a
                                            ' feminine form that differs from Jedinicno.
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 3, 'tri', 'tri', 'tri', 'tri' FROM Jezici"
                                            ' From 3 on, all four forms are the same word.
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 4, 'četiri', 'četiri', 'četiri', 'četiri' FROM Jezici"
                                            command.ExecuteNonQuery()
                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 5, 'pet', 'pet', 'pet', 'pet' FROM Jezici"
                                            command.ExecuteNonQuery()
                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 6, 'šest', 'šest', 'šest', 'šest' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 7, 'sedam', 'sedam', 'sedam', 'sedam' FROM Jezici"
                                            command.ExecuteNonQuery()
                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 8, 'osam', 'osam', 'osam', 'osam' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 9, 'devet', 'devet', 'devet', 'devet' FROM Jezici"
                                            command.ExecuteNonQuery()
                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 10, 'deset', 'deset', 'deset', 'deset' FROM Jezici"
                                            ' The words for 10–19 are stored whole rather than
                                            ' built from parts.
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 11, 'jedanaest', 'jedanaest', 'jedanaest', 'jedanaest' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 12, 'dvanaest', 'dvanaest', 'dvanaest', 'dvanaest' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 13, 'trinaest', 'trinaest', 'trinaest', 'trinaest' FROM Jezici"
                                            command.ExecuteNonQuery()
                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 14, 'četrnaest', 'četrnaest', 'četrnaest', 'četrnaest' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 15, 'petnaest', 'petnaest', 'petnaest', 'petnaest' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 16, 'šesnaest', 'šesnaest', 'šesnaest', 'šesnaest' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 17, 'sedamnaest', 'sedamnaest', 'sedamnaest', 'sedamnaest' FROM Jezici"
                                            command.ExecuteNonQuery()
                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 18, 'osamnaest', 'osamnaest', 'osamnaest', 'osamnaest' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 19, 'devetnaest', 'devetnaest', 'devetnaest', 'devetnaest' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 20, 'dvadeset', 'dvadeset', 'dvadeset', 'dvadeset' FROM Jezici"
                                            ' The tens start here at 20, and each later row adds
                                            ' ten.
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 30, 'trideset', 'trideset', 'trideset', 'trideset' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 40, 'četrdeset', 'četrdeset', 'četrdeset', 'četrdeset' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 50, 'pedeset', 'pedeset', 'pedeset', 'pedeset' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 60, 'šezdeset', 'šezdeset', 'šezdeset', 'šezdeset' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 70, 'sedamdeset', 'sedamdeset', 'sedamdeset', 'sedamdeset' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 80, 'osamdeset', 'osamdeset', 'osamdeset', 'osamdeset' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 90, 'devedeset', 'devedeset', 'devedeset', 'devedeset' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 100, 'sto', 'sto', 'sto', 'sto' FROM Jezici"
                                            ' The hundreds start here at 100, and each later row
                                            ' adds a hundred.
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 200, 'dvjesto', 'dvjesto', 'dvjesto', 'dvjesto' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 300, 'tristo', 'tristo', 'tristo', 'tristo' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 400, 'četristo', 'četristo', 'četristo', 'četristo' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 500, 'petsto', 'petsto', 'petsto', 'petsto' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 600, 'šesto', 'šesto', 'šesto', 'šesto' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 700, 'sedamsto', 'sedamsto', 'sedamsto', 'sedamsto' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 800, 'osamsto', 'osamsto', 'osamsto', 'osamsto' FROM Jezici"
                                            command.ExecuteNonQuery()

                                            command.CommandText = "INSERT INTO IznosiBroj (IDJezik, Broj, Jedinicno, Tisuca, Milion, Milijarda) SELECT ID, 900, 'devetsto', 'devetsto', 'devetsto', 'devetsto' FROM Jezici"
                                            ' 900 is the last number row. A failure part way
                                            ' leaves the earlier numbers in place, and the table
                                            ' is no longer empty on the next run.
                                            command.ExecuteNonQuery()

                                        End If

                                    End If

                                Catch ex As Exception
                                    ' Unlike the main pass, this message does not end the run;
                                    ' index creation below still goes ahead.
                                    MsgBox(ex.Message)
                                End Try
                            End If


                        End If
                        ' Sucelje is created empty; its indexes are added below in the same
                        ' run.
                        If PostojeSucelje = False Then
                            ' IDJezik is the primary key, so Sucelje can hold only one row per
                            ' language.
                            command.CommandText = "CREATE  TABLE ""Sucelje"" (""IDJezik"" INTEGER PRIMARY KEY  NOT NULL , ""Sta"" TEXT NOT NULL , ""Vrijednost"" TEXT NOT NULL )"
                            command.ExecuteNonQuery()
                        Else
                            ' PostojeFakturaArtikliProlazni comes from the main-database
                            ' pass. It is False only when FakturaArtikliProlazni did not exist
                            ' before this run, so these label changes happen only on the run
                            ' that creates the pass-through line tables.
                            If PostojeFakturaArtikliProlazni = False Then
                                ' The three UPDATEs set the same text for every language, with no
                                ' filter on IDJezik.
                                command.CommandText = "UPDATE Rijeci SET Vrijednost = 'Rabat (%)' WHERE Sta= 'RabatPosto' "
                                command.ExecuteNonQuery()
                                command.CommandText = "UPDATE Rijeci SET Vrijednost = 'Rabat' WHERE Sta= 'RabatIznos' "
                                command.ExecuteNonQuery()
                                command.CommandText = "UPDATE Rijeci SET Vrijednost = 'Cij.-Rab.' WHERE Sta= 'CijenaMinusRabat' "
                                command.ExecuteNonQuery()
                            End If

                        End If

                        ' Index rows came from the same single query as the tables, so no second
                        ' query is needed here.
                        drr = odt.Select("type = 'index'", "naziv")


                        For i = 0 To drr.Length - 1
                            ' sProvjera is not cleared before this loop, so it still holds the
                            ' index names from Baza.db. A name that exists only in the main
                            ' database also counts as present here.
                            sProvjera = sProvjera & " " & drr(i)("naziv").ToString()

                        Next

                        slovo = "IX_Rijeci_IDJezik"
                        If sProvjera.Contains(slovo) = False Then
                            ' Label rows are indexed by language.
                            command.CommandText = "CREATE INDEX ""IX_Rijeci_IDJezik"" ON ""Rijeci"" (""IDJezik"" ASC)"
                            command.ExecuteNonQuery()
                        End If

                        slovo = "IX_Rijeci_Sta"
                        If sProvjera.Contains(slovo) = False Then
                            ' Label rows are also indexed by key.
                            command.CommandText = "CREATE INDEX ""IX_Rijeci_Sta"" ON ""Rijeci"" (""Sta"" ASC)"
                            command.ExecuteNonQuery()
                        End If

                        slovo = "IX_Jezici_Naziv"
                        If sProvjera.Contains(slovo) = False Then
                            ' Jezici.Naziv is unique. Two languages with the same name make this
                            ' CREATE fail and end the pass in the Catch.
                            command.CommandText = "CREATE UNIQUE INDEX ""IX_Jezici_Naziv"" ON ""Jezici"" (""Naziv"" ASC)"
                            command.ExecuteNonQuery()
                        End If

                        slovo = "IX_Sucelje_IDJezik"
                        If sProvjera.Contains(slovo) = False Then
                            ' Sucelje is indexed by language, even though IDJezik is already its
                            ' primary key.
                            command.CommandText = "CREATE INDEX ""IX_Sucelje_IDJezik"" ON ""Sucelje"" (""IDJezik"" ASC)"
                            command.ExecuteNonQuery()
                        End If

                        slovo = "IX_Sucelje_Sta"
                        If sProvjera.Contains(slovo) = False Then
                            ' Sucelje is indexed by key.
                            command.CommandText = "CREATE INDEX ""IX_Sucelje_Sta"" ON ""Sucelje"" (""Sta"" ASC)"
                            command.ExecuteNonQuery()
                        End If


                    Catch ex As Exception
                        ' Any error here ends the language pass with only the message, and the
                        ' caller is not told.
                        MsgBox(ex.Message)
                        Return

                    Finally
                        ' The connection closes here, and the Using block disposes it when the
                        ' constructor returns.
                        connection.Close()
                    End Try


                End If

            End Using

        End If

    End Sub


End Class
