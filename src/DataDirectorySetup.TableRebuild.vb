' Rebuilds a table of a SQLite database so that it takes the column layout, declared types,
' defaults and constraints written in this class, while keeping its rows and their key values. One
' private function does all the work. A Select Case on the table name picks a branch, and that
' branch packs a rename, a create, a copy and a drop into a single command text. One
' ExecuteNonQuery call then runs those four statements in that order. The only state touched is
' the caller's command object and the database behind its connection, and each call rebuilds at
' most one table.
Partial Public Class DataDirectorySetup


    ''' <summary>
    ''' Rebuilds one table under its current column layout while keeping the rows it already holds.
    ''' The statements run in a fixed order: rename the old table, create the new one, copy the rows
    ''' across by position, then drop the renamed copy. dbKomanda must already be bound to an open
    ''' connection, and its CommandText is overwritten. A table name that matches no Case runs no
    ''' SQL, leaves the database unchanged and returns False; a rebuilt table returns True.
    ''' </summary>
    Private Function PostelajTipovePodataka(ByVal _table_name As String, ByVal dbKomanda As SQLite.SQLiteCommand) As Boolean


        ' The labels are compared against the whole name, the first match wins, and at most one
        ' branch runs per call. Under Visual Basic's default binary Option Compare the match is
        ' case-sensitive, so "artikli" falls to Case Else. A Nothing name matches no label either.
        ' dbKomanda is only read inside a matched branch, so an unknown name never touches it,
        ' even when it is Nothing.
        Select Case _table_name
            ' Artikli keeps 16 columns, and the SELECT names them in the same 16 positions as the
            ' CREATE: Cijena lands in the first column and MaloprodajnaCijena in the sixteenth.
            ' The INSERT has no column list. Adding a column to the CREATE without adding it to
            ' the SELECT makes SQLite reject the statement, because the column and value counts
            ' differ. Swapping two names in one list moves data into the wrong columns without any
            ' error.
            Case "Artikli"
                ' Between the rename and the end of the INSERT, the renamed table holds the only
                ' copy of the rows. If a table with the scratch name already exists, for example
                ' one left behind by an earlier call that failed after its rename, the ALTER
                ' fails. Indexes on the old table move with it on rename and disappear with the
                ' DROP, so the new table carries only the key declared in this CREATE.
                dbKomanda.CommandText = "ALTER TABLE [main].[Artikli] RENAME TO [oXHFcGcd04oXHFcGcd04_Artikli] ;" & _
                            "CREATE TABLE [main].[Artikli] ([Cijena] DECIMAL,[TBP] INTEGER,[NabCijena] DECIMAL,[ID] INTEGER PRIMARY KEY ,[Grupa] INTEGER,[Kolicina] DECIMAL, [Mjera] INTEGER,[Dodatno] TEXT,[Naziv] TEXT,[Sifra] TEXT,[Aktivan] INTEGER NOT NULL  DEFAULT (1) ,[IDSkladiste] INTEGER NOT NULL  DEFAULT (0) ,[PocetnoStanje] DECIMAL DEFAULT (0) ,[PocetnaNabavna] DECIMAL DEFAULT (0) ,[IDFond] INTEGER, MaloprodajnaCijena DECIMAL DEFAULT 0) ;" & _
                             "INSERT INTO [main].[Artikli] SELECT [Cijena],[TBP],[NabCijena],[ID],[Grupa],[Kolicina],[Mjera],[Dodatno],[Naziv],[Sifra],[Aktivan],[IDSkladiste], [PocetnoStanje],[PocetnaNabavna],[IDFond], MaloprodajnaCijena FROM [main].[oXHFcGcd04oXHFcGcd04_Artikli] ;" & _
                            "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Artikli]"
                ' The defaults on Aktivan, IDSkladiste, PocetnoStanje, PocetnaNabavna and
                ' MaloprodajnaCijena do not fill the copied rows, because the SELECT supplies
                ' every column explicitly. They apply only to later inserts that leave those
                ' columns out. An old NULL in Aktivan or IDSkladiste breaks the NOT NULL rule and
                ' makes this call throw.
                dbKomanda.ExecuteNonQuery()
            ' DostavnicaArtikli carries 21 columns, with ID declared INTEGER PRIMARY KEY at
            ' position 16. Because the SELECT copies ID explicitly, each row keeps its old key: a
            ' row with ID 57 is still 57 after the rebuild. Any stored values that refer to these
            ' IDs therefore still match the same rows.
            Case "DostavnicaArtikli"
                ' Skonto and SkontoPosto are read from the old table by name, so that table must
                ' already have both. If either is missing, SQLite reports no such column. By then
                ' the rename and the CREATE have already run. Outside a transaction opened by the
                ' caller, the data is left under the scratch name next to a new, empty table.
                dbKomanda.CommandText = "ALTER TABLE [main].[DostavnicaArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_DostavnicaArtikli] ;" & _
                            "CREATE TABLE [main].[DostavnicaArtikli] ([artikal] INTEGER,[rbr] INTEGER,[Mjera] INTEGER,[Ukupno] DECIMAL,[PorezIznos] DECIMAL,[PorezStopa] DECIMAL,[TBP] INTEGER,[Cijena] DECIMAL,[Rabat] DECIMAL,[RabatPosto] DECIMAL,[NabCijena] DECIMAL,[CijenaNabava] DECIMAL,[Kolicina] DECIMAL,[Naziv] TEXT,[Sifra] TEXT,[ID] INTEGER PRIMARY KEY ,[IDArtikal] INTEGER,[IDDostavnica] INTEGER,[DodatniTekst] TEXT, Skonto DECIMAL DEFAULT 0, SkontoPosto DECIMAL DEFAULT 0) ;" & _
                             "INSERT INTO [main].[DostavnicaArtikli] SELECT [artikal],[rbr],[Mjera],[Ukupno],[PorezIznos],[PorezStopa],[TBP],[Cijena],[Rabat],[RabatPosto],[NabCijena],[CijenaNabava],[Kolicina],[Naziv],[Sifra],[ID],[IDArtikal],[IDDostavnica],[DodatniTekst], Skonto, SkontoPosto FROM [main].[oXHFcGcd04oXHFcGcd04_DostavnicaArtikli] ;" & _
                            "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_DostavnicaArtikli]"
                ' ExecuteNonQuery runs the four statements one after another on dbKomanda's
                ' connection, and the row count it returns is discarded. If any statement fails,
                ' the call throws and no Return in this function runs. Statements that already
                ' completed are not undone here, so recovery is left to whoever catches the
                ' exception.
                dbKomanda.ExecuteNonQuery()
            ' DostavnicaMaloArtikli uses the same 21-column layout and copy list as
            ' DostavnicaArtikli, with its own scratch name. The two tables can be rebuilt in
            ' either order without clashing.
            Case "DostavnicaMaloArtikli"
                dbKomanda.CommandText = "ALTER TABLE [main].[DostavnicaMaloArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_DostavnicaMaloArtikli] ;" & _
                            "CREATE TABLE [main].[DostavnicaMaloArtikli] ([artikal] INTEGER,[rbr] INTEGER,[Mjera] INTEGER,[Ukupno] DECIMAL,[PorezIznos] DECIMAL,[PorezStopa] DECIMAL,[TBP] INTEGER,[Cijena] DECIMAL,[Rabat] DECIMAL,[RabatPosto] DECIMAL,[NabCijena] DECIMAL,[CijenaNabava] DECIMAL,[Kolicina] DECIMAL,[Naziv] TEXT,[Sifra] TEXT,[ID] INTEGER PRIMARY KEY ,[IDArtikal] INTEGER,[IDDostavnica] INTEGER,[DodatniTekst] TEXT, Skonto DECIMAL DEFAULT 0, SkontoPosto DECIMAL DEFAULT 0) ;" & _
                             "INSERT INTO [main].[DostavnicaMaloArtikli] SELECT [artikal],[rbr],[Mjera],[Ukupno],[PorezIznos],[PorezStopa],[TBP],[Cijena],[Rabat],[RabatPosto],[NabCijena],[CijenaNabava],[Kolicina],[Naziv],[Sifra],[ID],[IDArtikal],[IDDostavnica],[DodatniTekst], Skonto, SkontoPosto FROM [main].[oXHFcGcd04oXHFcGcd04_DostavnicaMaloArtikli] ;" & _
                            "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_DostavnicaMaloArtikli]"
                dbKomanda.ExecuteNonQuery()
            ' DostavnicaNormativ has six columns, all NOT NULL, and no declared key. SQLite
            ' therefore gives each copied row a fresh hidden rowid, in the order the SELECT
            ' returns the rows. A NULL anywhere in the old data, such as a NULL Kolicina, makes
            ' the INSERT fail with a NOT NULL constraint error.
            Case "DostavnicaNormativ"
                ' Columns declared DECIMAL get NUMERIC affinity, so values are converted as they
                ' are copied. A text value '12.50' in the old Kolicina is stored as the number
                ' 12.5 in the new column. Text that does not read as a number stays text.
                dbKomanda.CommandText = "ALTER TABLE [main].[DostavnicaNormativ] RENAME TO [oXHFcGcd04oXHFcGcd04_DostavnicaNormativ] ;" & _
                            "CREATE TABLE [main].[DostavnicaNormativ] ([IDDostavnicaArtikli] INTEGER NOT NULL ,[IDDostavnica] INTEGER NOT NULL ,[IDArtikal] INTEGER NOT NULL ,[Kolicina] DECIMAL NOT NULL ,[Artikal] INTEGER NOT NULL ,[rbr] INTEGER NOT NULL ) ;" & _
                             "INSERT INTO [main].[DostavnicaNormativ] SELECT [IDDostavnicaArtikli],[IDDostavnica],[IDArtikal],[Kolicina],[Artikal],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_DostavnicaNormativ] ;" & _
                            "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_DostavnicaNormativ]"
                dbKomanda.ExecuteNonQuery()
            ' DostavnicaMaloNormativ mirrors DostavnicaNormativ column for column, with the same
            ' NOT NULL rule on all six columns and no key. Its copied rows also get new hidden
            ' rowids.
            Case "DostavnicaMaloNormativ"
                dbKomanda.CommandText = "ALTER TABLE [main].[DostavnicaMaloNormativ] RENAME TO [oXHFcGcd04oXHFcGcd04_DostavnicaMaloNormativ] ;" & _
                            "CREATE TABLE [main].[DostavnicaMaloNormativ] ([IDDostavnicaArtikli] INTEGER NOT NULL ,[IDDostavnica] INTEGER NOT NULL ,[IDArtikal] INTEGER NOT NULL ,[Kolicina] DECIMAL NOT NULL ,[Artikal] INTEGER NOT NULL ,[rbr] INTEGER NOT NULL ) ;" & _
                             "INSERT INTO [main].[DostavnicaMaloNormativ] SELECT [IDDostavnicaArtikli],[IDDostavnica],[IDArtikal],[Kolicina],[Artikal],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_DostavnicaMaloNormativ] ;" & _
                            "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_DostavnicaMaloNormativ]"
                dbKomanda.ExecuteNonQuery()
            ' Dostavnice has 28 columns, and the SELECT lists the same 28 in the same order,
            ' ending with Skonto. Old rows keep their own values in columns that carry defaults,
            ' such as IDDostavljac or Kvacica: a stored 5 stays 5. A stored NULL in IspisJezik,
            ' Jedinica, Tecaj or Kvacica, which are all NOT NULL, stops the copy.
            Case "Dostavnice"
                dbKomanda.CommandText = "ALTER TABLE [main].[Dostavnice] RENAME TO [oXHFcGcd04oXHFcGcd04_Dostavnice] ;" & _
                              "CREATE TABLE [main].[Dostavnice] ([storno] INTEGER,[Datum] DATETIME,[ID] INTEGER PRIMARY KEY ,[Iznos] DECIMAL,[Odgoda] INTEGER,[Partner] INTEGER,[Porez] DECIMAL,[Sveukupno] DECIMAL,[Ukupno] DECIMAL,[Broj] INTEGER,[Rabat] DECIMAL,[Placeno] INTEGER DEFAULT (0) ,[PlacenoDatum] DATETIME,[BrojDodatno] TEXT,[IDFaktura] INTEGER,[Komentar] TEXT,[IspisJezik] INTEGER NOT NULL  DEFAULT (0) ,[IDValuta] INTEGER,[Jedinica] DECIMAL NOT NULL  DEFAULT (1) ,[Tecaj] DECIMAL NOT NULL  DEFAULT (1) ,[IDPonuda] INTEGER,[Kvacica] INTEGER NOT NULL  DEFAULT (0) ,[IDDostavljac] INTEGER DEFAULT (-1) ,[IDOperater] INTEGER DEFAULT (-1) ,[Izradio] TEXT,[IDKontakt] INTEGER DEFAULT (-1) ,[IDVozilo] INTEGER DEFAULT (-1) , Skonto DECIMAL DEFAULT 0) ;" & _
                               "INSERT INTO [main].[Dostavnice] SELECT [storno],[Datum],[ID],[Iznos],[Odgoda],[Partner],[Porez],[Sveukupno],[Ukupno],[Broj],[Rabat],[Placeno],[PlacenoDatum],[BrojDodatno],[IDFaktura],[Komentar],[IspisJezik],[IDValuta],[Jedinica],[Tecaj],[IDPonuda],[Kvacica],[IDDostavljac],[IDOperater],[Izradio],[IDKontakt],[IDVozilo], Skonto FROM [main].[oXHFcGcd04oXHFcGcd04_Dostavnice] ;" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Dostavnice]"

                dbKomanda.ExecuteNonQuery()
            ' DostavniceMalo is renamed to the same scratch name that the Dostavnice branch uses.
            ' The two never run in the same call, and each branch drops that name at its end, so
            ' after either one succeeds the name is free for the other. After a failure between
            ' rename and drop in either branch, the leftover scratch table makes both branches'
            ' renames fail.
            Case "DostavniceMalo"
                ' The INSERT reads from that shared scratch name. The rows copied into
                ' DostavniceMalo are therefore exactly the rows its own rename moved aside a
                ' moment earlier in the same command. Its 28 columns match the Dostavnice layout
                ' position for position.
                dbKomanda.CommandText = "ALTER TABLE [main].[DostavniceMalo] RENAME TO [oXHFcGcd04oXHFcGcd04_Dostavnice] ;" & _
                               "CREATE TABLE [main].[DostavniceMalo] ([storno] INTEGER,[Datum] DATETIME,[ID] INTEGER PRIMARY KEY ,[Iznos] DECIMAL,[Odgoda] INTEGER,[Partner] INTEGER,[Porez] DECIMAL,[Sveukupno] DECIMAL,[Ukupno] DECIMAL,[Broj] INTEGER,[Rabat] DECIMAL,[Placeno] INTEGER DEFAULT (0) ,[PlacenoDatum] DATETIME,[BrojDodatno] TEXT,[IDFaktura] INTEGER,[Komentar] TEXT,[IspisJezik] INTEGER NOT NULL  DEFAULT (0) ,[IDValuta] INTEGER,[Jedinica] DECIMAL NOT NULL  DEFAULT (1) ,[Tecaj] DECIMAL NOT NULL  DEFAULT (1) ,[IDPonuda] INTEGER,[Kvacica] INTEGER NOT NULL  DEFAULT (0) ,[IDDostavljac] INTEGER DEFAULT (-1) ,[IDOperater] INTEGER DEFAULT (-1) ,[Izradio] TEXT,[IDKontakt] INTEGER DEFAULT (-1) ,[IDVozilo] INTEGER DEFAULT (-1) , Skonto DECIMAL DEFAULT 0) ;" & _
                               "INSERT INTO [main].[DostavniceMalo] SELECT [storno],[Datum],[ID],[Iznos],[Odgoda],[Partner],[Porez],[Sveukupno],[Ukupno],[Broj],[Rabat],[Placeno],[PlacenoDatum],[BrojDodatno],[IDFaktura],[Komentar],[IspisJezik],[IDValuta],[Jedinica],[Tecaj],[IDPonuda],[Kvacica],[IDDostavljac],[IDOperater],[Izradio],[IDKontakt],[IDVozilo], Skonto FROM [main].[oXHFcGcd04oXHFcGcd04_Dostavnice] ;" & _
                               "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Dostavnice]"

                dbKomanda.ExecuteNonQuery()

            ' DostavniceDobavljaca keeps 21 columns with ID first. IDOperater defaults to -1 and
            ' Ovisni to 0, but only for rows added later without those values. Each copied row
            ' carries whatever the old table held, NULL included, since neither column is NOT
            ' NULL.
            Case "DostavniceDobavljaca"
                dbKomanda.CommandText = "ALTER TABLE [main].[DostavniceDobavljaca] RENAME TO [oXHFcGcd04oXHFcGcd04_DostavniceDobavljaca] ;" & _
                             "CREATE TABLE [main].[DostavniceDobavljaca] ([ID] INTEGER PRIMARY KEY ,[Broj] INTEGER,[Datum] DATETIME,[Partner] INTEGER,[Odgoda] INTEGER,[storno] INTEGER,[DobavljacBroj] TEXT,[Kupovni] DECIMAL,[Rabat] DECIMAL,[Ukupno] DECIMAL,[Porez] DECIMAL,[Sveukupno] DECIMAL,[ProdajaUkupno] DECIMAL,[IDUFaktura] INTEGER,[Komentar] TEXT,[IDValuta] INTEGER,[Jedinica] DECIMAL NOT NULL  DEFAULT (1) ,[Tecaj] DECIMAL NOT NULL  DEFAULT (1) ,[Kvacica] INTEGER NOT NULL  DEFAULT (0) ,[Ovisni] DECIMAL DEFAULT (0) ,[IDOperater] INTEGER DEFAULT (-1) ) ;" & _
                              "INSERT INTO [main].[DostavniceDobavljaca] SELECT [ID],[Broj],[Datum],[Partner],[Odgoda],[storno],[DobavljacBroj],[Kupovni],[Rabat],[Ukupno],[Porez],[Sveukupno],[ProdajaUkupno],[IDUFaktura],[Komentar],[IDValuta],[Jedinica],[Tecaj],[Kvacica],[Ovisni],[IDOperater] FROM [main].[oXHFcGcd04oXHFcGcd04_DostavniceDobavljaca];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_DostavniceDobavljaca]"
                dbKomanda.ExecuteNonQuery()

            ' DostavniceDobavljacaArtikli is one of two branches, the other being Porezi, whose
            ' INSERT names its target columns. It lists 21 of the 22 new columns and leaves out
            ' MaloprodajnaCijena. The old table therefore need not have that column, and every
            ' copied row gets NULL there, because the column declares no default.
            Case "DostavniceDobavljacaArtikli"
                ' With a named column list, the selected values are paired with the named targets
                ' rather than with the CREATE order. For example, the first selected value, ID,
                ' goes to ID, which also happens to be the first column created. The two lists
                ' must stay the same length and in matching order, or the INSERT either fails or
                ' puts values into the wrong columns.
                dbKomanda.CommandText = "ALTER TABLE [main].[DostavniceDobavljacaArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_DostavniceDobavljacaArtikli] ;" & _
                             "CREATE TABLE [main].[DostavniceDobavljacaArtikli] ([ID] INTEGER PRIMARY KEY ,[IDArtikal] INTEGER,[IDDostavnica] INTEGER,[Sifra] TEXT,[Naziv] TEXT,[Kolicina] DECIMAL,[Kupovna] DECIMAL,[Rabat] DECIMAL,[RabatPosto] DECIMAL,[NabCijena] DECIMAL,[ProdCijena] DECIAMAL,[Grupa] INTEGER,[Mjera] INTEGER,[rbr] INTEGER,[tbp] INTEGER,[TBPNabava] INTEGER,[PorezNabava] DECIMAL,[PorezStopaNabava] DECIMAL,[Ovisni] DECIMAL DEFAULT (0) ,[DodatniTekst] TEXT,[IDSkladiste] INTEGER, MaloprodajnaCijena DECIMAL) ;" & _
                              "INSERT INTO [main].[DostavniceDobavljacaArtikli] ([ID],[IDArtikal],[IDDostavnica],[Sifra],[Naziv],[Kolicina],[Kupovna],[Rabat],[RabatPosto],[NabCijena],[ProdCijena],[Grupa],[Mjera],[rbr],[tbp],[TBPNabava],[PorezNabava],[PorezStopaNabava],[Ovisni],[DodatniTekst],[IDSkladiste]) SELECT [ID],[IDArtikal],[IDDostavnica],[Sifra],[Naziv],[Kolicina],[Kupovna],[Rabat],[RabatPosto],[NabCijena],[ProdCijena],[Grupa],[Mjera],[rbr],[tbp],[TBPNabava],[PorezNabava],[PorezStopaNabava],[Ovisni],[DodatniTekst],[IDSkladiste] FROM [main].[oXHFcGcd04oXHFcGcd04_DostavniceDobavljacaArtikli];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_DostavniceDobavljacaArtikli]"
                dbKomanda.ExecuteNonQuery()

            ' FakturaArtikli has the same 21-column shape as DostavnicaArtikli, with IDFaktura at
            ' position 18 where that table has IDDostavnica. ID stays at position 16, so existing
            ' keys are carried over unchanged.
            Case "FakturaArtikli"
                ' Skonto and SkontoPosto default to 0 in the new table, but their values are
                ' copied from the old one. A row whose old Skonto was NULL stays NULL, and the
                ' default shows up only in rows inserted later without that column.
                dbKomanda.CommandText = "ALTER TABLE [main].[FakturaArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_FakturaArtikli] ;" & _
                            "CREATE TABLE [main].[FakturaArtikli] ([artikal] INTEGER,[rbr] INTEGER,[Mjera] INTEGER,[Ukupno] DECIMAL,[PorezIznos] DECIMAL,[PorezStopa] DECIMAL,[TBP] INTEGER,[Cijena] DECIMAL,[Rabat] DECIMAL,[RabatPosto] DECIMAL,[NabCijena] DECIMAL,[CijenaNabava] DECIMAL,[Kolicina] DECIMAL,[Naziv] TEXT,[Sifra] TEXT,[ID] INTEGER PRIMARY KEY ,[IDArtikal] INTEGER,[IDFaktura] INTEGER,[DodatniTekst] TEXT, Skonto DECIMAL DEFAULT 0, SkontoPosto DECIMAL DEFAULT 0) ;" & _
                              "INSERT INTO [main].[FakturaArtikli] SELECT [artikal],[rbr],[Mjera],[Ukupno],[PorezIznos],[PorezStopa],[TBP],[Cijena],[Rabat],[RabatPosto],[NabCijena],[CijenaNabava],[Kolicina],[Naziv],[Sifra],[ID],[IDArtikal],[IDFaktura],[DodatniTekst], Skonto, SkontoPosto FROM [main].[oXHFcGcd04oXHFcGcd04_FakturaArtikli];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_FakturaArtikli]"
                dbKomanda.ExecuteNonQuery()

            ' FakturaArtikliMalo repeats the FakturaArtikli layout with its own scratch name. Each
            ' branch carries its own literal CREATE and SELECT, so a change to one layout is not
            ' picked up by the other.
            Case "FakturaArtikliMalo"
                dbKomanda.CommandText = "ALTER TABLE [main].[FakturaArtikliMalo] RENAME TO [oXHFcGcd04oXHFcGcd04_FakturaArtikliMalo] ;" & _
                             "CREATE TABLE [main].[FakturaArtikliMalo] ([artikal] INTEGER,[rbr] INTEGER,[Mjera] INTEGER,[Ukupno] DECIMAL,[PorezIznos] DECIMAL,[PorezStopa] DECIMAL,[TBP] INTEGER,[Cijena] DECIMAL,[Rabat] DECIMAL,[RabatPosto] DECIMAL,[NabCijena] DECIMAL,[CijenaNabava] DECIMAL,[Kolicina] DECIMAL,[Naziv] TEXT,[Sifra] TEXT,[ID] INTEGER PRIMARY KEY ,[IDArtikal] INTEGER,[IDFaktura] INTEGER,[DodatniTekst] TEXT, Skonto DECIMAL DEFAULT 0, SkontoPosto DECIMAL DEFAULT 0) ;" & _
                              "INSERT INTO [main].[FakturaArtikliMalo] SELECT [artikal],[rbr],[Mjera],[Ukupno],[PorezIznos],[PorezStopa],[TBP],[Cijena],[Rabat],[RabatPosto],[NabCijena],[CijenaNabava],[Kolicina],[Naziv],[Sifra],[ID],[IDArtikal],[IDFaktura],[DodatniTekst], Skonto, SkontoPosto FROM [main].[oXHFcGcd04oXHFcGcd04_FakturaArtikliMalo];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_FakturaArtikliMalo]"
                dbKomanda.ExecuteNonQuery()
            ' FakturaDostavnice holds three NOT NULL integer columns and no key, so each copied
            ' row gets a new hidden rowid. Duplicate rows in the old table are copied as
            ' duplicates, because nothing in the new table declares them unique.
            Case "FakturaDostavnice"
                dbKomanda.CommandText = "ALTER TABLE [main].[FakturaDostavnice] RENAME TO [oXHFcGcd04oXHFcGcd04_FakturaDostavnice];" & _
                          "CREATE TABLE [main].[FakturaDostavnice] ([IDFaktura] INTEGER NOT NULL ,[IDDostavnica] INTEGER NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                         "INSERT INTO [main].[FakturaDostavnice] SELECT [IDFaktura],[IDDostavnica],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_FakturaDostavnice];" & _
                          "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_FakturaDostavnice]"
                dbKomanda.ExecuteNonQuery()

            ' FakturaMaloDostavnice borrows the FakturaDostavnice scratch name for its rename,
            ' copy and drop. Both branches leave the name unused when they succeed. A scratch
            ' table left behind by a failed run of either branch blocks the rename in both.
            Case "FakturaMaloDostavnice"
                dbKomanda.CommandText = "ALTER TABLE [main].[FakturaMaloDostavnice] RENAME TO [oXHFcGcd04oXHFcGcd04_FakturaDostavnice];" & _
                          "CREATE TABLE [main].[FakturaMaloDostavnice] ([IDFaktura] INTEGER NOT NULL ,[IDDostavnica] INTEGER NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                         "INSERT INTO [main].[FakturaMaloDostavnice] SELECT [IDFaktura],[IDDostavnica],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_FakturaDostavnice];" & _
                          "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_FakturaDostavnice]"
                dbKomanda.ExecuteNonQuery()

            ' FakturaMaloNormativ has six NOT NULL columns. An old row with NULL in any of them,
            ' such as rbr, makes the INSERT fail. The rows then stay under the scratch name unless
            ' the caller's transaction is rolled back.
            Case "FakturaMaloNormativ"
                dbKomanda.CommandText = "ALTER TABLE [main].[FakturaMaloNormativ] RENAME TO [oXHFcGcd04oXHFcGcd04_FakturaMaloNormativ];" & _
                          "CREATE TABLE [main].[FakturaMaloNormativ] ([IDFakturaArtikli] INTEGER NOT NULL ,[IDFaktura] INTEGER NOT NULL ,[IDArtikal] INTEGER NOT NULL ,[Kolicina] DECIMAL NOT NULL ,[Artikal] INTEGER NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                         "INSERT INTO [main].[FakturaMaloNormativ] SELECT [IDFakturaArtikli],[IDFaktura],[IDArtikal],[Kolicina],[Artikal],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_FakturaMaloNormativ];" & _
                          "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_FakturaMaloNormativ]"
                dbKomanda.ExecuteNonQuery()
            ' FakturaNormativ renames itself to the scratch name written in the
            ' FakturaMaloNormativ branch, and its copy and drop use that same name. The two
            ' branches therefore share one scratch table name, like the other pairs above.
            Case "FakturaNormativ"
                dbKomanda.CommandText = "ALTER TABLE [main].[FakturaNormativ] RENAME TO [oXHFcGcd04oXHFcGcd04_FakturaMaloNormativ];" & _
                          "CREATE TABLE [main].[FakturaNormativ] ([IDFakturaArtikli] INTEGER NOT NULL ,[IDFaktura] INTEGER NOT NULL ,[IDArtikal] INTEGER NOT NULL ,[Kolicina] DECIMAL NOT NULL ,[Artikal] INTEGER NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                         "INSERT INTO [main].[FakturaNormativ] SELECT [IDFakturaArtikli],[IDFaktura],[IDArtikal],[Kolicina],[Artikal],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_FakturaMaloNormativ];" & _
                          "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_FakturaMaloNormativ]"
                dbKomanda.ExecuteNonQuery()

            ' Fakture has 25 columns and copies all 25 by position. ID sits fourth, after
            ' IDPonuda, storno and Datum, and both lists must keep it there. If a non-integer
            ' value reaches the INTEGER PRIMARY KEY column, for instance a date text moved there
            ' by a reordered SELECT, SQLite raises a datatype mismatch.
            Case "Fakture"
                ' DatumOtpreme, Datum and PlacenoDatum are DATETIME, which SQLite gives NUMERIC
                ' affinity. Date text that does not read as a number is stored unchanged, and a
                ' numeric value stays numeric. The copy does not turn one form into the other.
                dbKomanda.CommandText = "ALTER TABLE [main].[Fakture] RENAME TO [oXHFcGcd04oXHFcGcd04_Fakture];" & _
                           "CREATE TABLE [main].[Fakture] ([IDPonuda] INTEGER,[storno] INTEGER,[Datum] DATETIME,[ID] INTEGER PRIMARY KEY ,[Iznos] DECIMAL,[Odgoda] INTEGER,[Partner] INTEGER,[Porez] DECIMAL,[Sveukupno] DECIMAL,[Ukupno] DECIMAL,[Broj] INTEGER,[Rabat] DECIMAL,[Placeno] INTEGER DEFAULT (0) ,[PlacenoDatum] DATETIME,[BrojDodatno] TEXT,[Komentar] TEXT,[IDNacPlac] INTEGER DEFAULT (0) ,[IspisJezik] INTEGER NOT NULL  DEFAULT (0) ,[IDValuta] INTEGER,[Jedinica] DECIMAL NOT NULL  DEFAULT (1) ,[Tecaj] DECIMAL NOT NULL  DEFAULT (1) ,[DatumOtpreme] DATETIME,[IDOperater] INTEGER DEFAULT (-1) ,[Izradio] TEXT, Skonto DECIMAL DEFAULT 0);" & _
                              "INSERT INTO [main].[Fakture] SELECT [IDPonuda],[storno],[Datum],[ID],[Iznos],[Odgoda],[Partner],[Porez],[Sveukupno],[Ukupno],[Broj],[Rabat],[Placeno],[PlacenoDatum],[BrojDodatno],[Komentar],[IDNacPlac],[IspisJezik],[IDValuta],[Jedinica],[Tecaj],[DatumOtpreme],[IDOperater],[Izradio], Skonto FROM [main].[oXHFcGcd04oXHFcGcd04_Fakture];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Fakture]"
                dbKomanda.ExecuteNonQuery()

            ' FaktureMalo reuses the Fakture scratch name. Its CREATE and SELECT match the Fakture
            ' branch column for column, so both tables end up with the same 25-column layout.
            Case "FaktureMalo"
                dbKomanda.CommandText = "ALTER TABLE [main].[FaktureMalo] RENAME TO [oXHFcGcd04oXHFcGcd04_Fakture];" & _
                           "CREATE TABLE [main].[FaktureMalo] ([IDPonuda] INTEGER,[storno] INTEGER,[Datum] DATETIME,[ID] INTEGER PRIMARY KEY ,[Iznos] DECIMAL,[Odgoda] INTEGER,[Partner] INTEGER,[Porez] DECIMAL,[Sveukupno] DECIMAL,[Ukupno] DECIMAL,[Broj] INTEGER,[Rabat] DECIMAL,[Placeno] INTEGER DEFAULT (0) ,[PlacenoDatum] DATETIME,[BrojDodatno] TEXT,[Komentar] TEXT,[IDNacPlac] INTEGER DEFAULT (0) ,[IspisJezik] INTEGER NOT NULL  DEFAULT (0) ,[IDValuta] INTEGER,[Jedinica] DECIMAL NOT NULL  DEFAULT (1) ,[Tecaj] DECIMAL NOT NULL  DEFAULT (1) ,[DatumOtpreme] DATETIME,[IDOperater] INTEGER DEFAULT (-1) ,[Izradio] TEXT, Skonto DECIMAL DEFAULT 0);" & _
                              "INSERT INTO [main].[FaktureMalo] SELECT [IDPonuda],[storno],[Datum],[ID],[Iznos],[Odgoda],[Partner],[Porez],[Sveukupno],[Ukupno],[Broj],[Rabat],[Placeno],[PlacenoDatum],[BrojDodatno],[Komentar],[IDNacPlac],[IspisJezik],[IDValuta],[Jedinica],[Tecaj],[DatumOtpreme],[IDOperater],[Izradio], Skonto  FROM [main].[oXHFcGcd04oXHFcGcd04_Fakture];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Fakture]"
                dbKomanda.ExecuteNonQuery()

            ' FakturePlacanje has five NOT NULL columns, with ID as the key. IDFakture, Datum,
            ' Iznos and rbr must be non-NULL in every old row, or the copy stops. The key values
            ' are kept as stored.
            Case "FakturePlacanje"
                dbKomanda.CommandText = "ALTER TABLE [main].[FakturePlacanje] RENAME TO [oXHFcGcd04oXHFcGcd04_FakturePlacanje];" & _
                           "CREATE TABLE [main].[FakturePlacanje] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDFakture] INTEGER NOT NULL ,[Datum] DATETIME NOT NULL ,[Iznos] DECIMAL NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                              "INSERT INTO [main].[FakturePlacanje] SELECT [ID],[IDFakture],[Datum],[Iznos],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_FakturePlacanje];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_FakturePlacanje]"
                dbKomanda.ExecuteNonQuery()
            ' FaktureMaloPlacanje uses the FakturePlacanje scratch name, and its five columns
            ' match FakturePlacanje exactly. The shared-name rule from the other pairs applies
            ' here too.
            Case "FaktureMaloPlacanje"
                dbKomanda.CommandText = "ALTER TABLE [main].[FaktureMaloPlacanje] RENAME TO [oXHFcGcd04oXHFcGcd04_FakturePlacanje];" & _
                           "CREATE TABLE [main].[FaktureMaloPlacanje] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDFakture] INTEGER NOT NULL ,[Datum] DATETIME NOT NULL ,[Iznos] DECIMAL NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                              "INSERT INTO [main].[FaktureMaloPlacanje] SELECT [ID],[IDFakture],[Datum],[Iznos],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_FakturePlacanje];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_FakturePlacanje]"
                dbKomanda.ExecuteNonQuery()
            ' Fondovi declares Naziv as NVARCHAR. SQLite gives that TEXT affinity because the type
            ' name contains CHAR, so a number stored there, say 7, is kept as the text '7'.
            ' Sustav, Aktivan and Uvjetan are NOT NULL, so old NULLs in them stop the copy even
            ' though each declares a default.
            Case "Fondovi"
                dbKomanda.CommandText = "ALTER TABLE [main].[Fondovi] RENAME TO [oXHFcGcd04oXHFcGcd04_Fondovi];" & _
                           "CREATE TABLE [main].[Fondovi] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Naziv] NVARCHAR NOT NULL ,[IDPorez] INTEGER,[Posto] DECIMAL,[IDFondParent] INTEGER,[RbrFondParent] INTEGER DEFAULT (0) ,[Sustav] INTEGER NOT NULL  DEFAULT (-1) ,[Aktivan] INTEGER NOT NULL  DEFAULT (1) ,[Uvjetan] INTEGER NOT NULL  DEFAULT (1) );" & _
                              "INSERT INTO [main].[Fondovi] SELECT [ID],[Naziv],[IDPorez],[Posto],[IDFondParent],[RbrFondParent],[Sustav],[Aktivan],[Uvjetan] FROM [main].[oXHFcGcd04oXHFcGcd04_Fondovi];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Fondovi]"
                dbKomanda.ExecuteNonQuery()
            ' The CREATE and INSERT pieces of FondoviPrometi start with a space. SQLite ignores
            ' leading whitespace, so the four statements still run as in the other branches.
            ' IDDokument and VrstaDokument default to -1, but the copy supplies them, so each row
            ' keeps its stored value.
            Case "FondoviPrometi"
                dbKomanda.CommandText = "ALTER TABLE [main].[FondoviPrometi] RENAME TO [oXHFcGcd04oXHFcGcd04_FondoviPrometi];" & _
                           " CREATE TABLE [main].[FondoviPrometi] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDFond] INTEGER NOT NULL ,[IDDokument] INTEGER NOT NULL  DEFAULT (-1) ,[VrstaDokument] INTEGER NOT NULL  DEFAULT (-1) ,[Datum] DATETIME NOT NULL ,[Iznos] DECIMAL NOT NULL ,[Komentar] TEXT,[IDPrometParent] INTEGER);" & _
                              " INSERT INTO [main].[FondoviPrometi] SELECT [ID],[IDFond],[IDDokument],[VrstaDokument],[Datum],[Iznos],[Komentar],[IDPrometParent] FROM [main].[oXHFcGcd04oXHFcGcd04_FondoviPrometi] ;" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_FondoviPrometi]"
                dbKomanda.ExecuteNonQuery()
            ' Mjere keeps just two columns, ID and Naziv. An ID such as 3 stays 3, which keeps any
            ' stored references to it valid, and Naziv keeps TEXT affinity.
            Case "Mjere"
                dbKomanda.CommandText = "ALTER TABLE [main].[Mjere] RENAME TO [oXHFcGcd04oXHFcGcd04_Mjere];" & _
                           "CREATE TABLE [main].[Mjere] ([ID] INTEGER PRIMARY KEY ,[Naziv] TEXT);" & _
                              "INSERT INTO [main].[Mjere] SELECT [ID],[Naziv] FROM [main].[oXHFcGcd04oXHFcGcd04_Mjere];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Mjere]"
                dbKomanda.ExecuteNonQuery()


            ' Narudzbenica copies 18 columns. IDPartner, Datum, Broj, Vrijednost, VrijediDana and
            ' Kvacica are NOT NULL. An old row with NULL in any of them stops the INSERT, even
            ' though Vrijednost, VrijediDana and Kvacica declare defaults.
            Case "Narudzbenica"
                dbKomanda.CommandText = "ALTER TABLE [main].[Narudzbenica] RENAME TO [oXHFcGcd04oXHFcGcd04_Narudzbenica];" & _
                           "CREATE TABLE [main].[Narudzbenica] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDPartner] INTEGER NOT NULL ,[IDPartnerKontakt] INTEGER,[Datum] DATETIME NOT NULL ,[Broj] INTEGER NOT NULL ,[BrojDodatno] TEXT,[TekstPrije] TEXT,[TekstPoslije] TEXT,[Vrijednost] DECIMAL NOT NULL  DEFAULT (0) ,[Storno] INTEGER DEFAULT (0) ,[Komentar] TEXT,[VrijediDana] INTEGER NOT NULL  DEFAULT (0) ,[IDUFaktura] INTEGER,[IDNabavnaAkcija] INTEGER,[IDDostavnicaDobavljaca] INTEGER,[Kvacica] INTEGER NOT NULL  DEFAULT (0) ,[IDOperater] INTEGER DEFAULT (-1) ,[Izradio] TEXT);" & _
                              "INSERT INTO [main].[Narudzbenica] SELECT [ID],[IDPartner],[IDPartnerKontakt],[Datum],[Broj],[BrojDodatno],[TekstPrije],[TekstPoslije],[Vrijednost],[Storno],[Komentar],[VrijediDana],[IDUFaktura],[IDNabavnaAkcija],[IDDostavnicaDobavljaca],[Kvacica],[IDOperater],[Izradio] FROM [main].[oXHFcGcd04oXHFcGcd04_Narudzbenica];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Narudzbenica]"
                dbKomanda.ExecuteNonQuery()


            ' NarudzbenicaArtikli has no key column, so copied rows get new hidden rowids. Its
            ' Mjera is TEXT, unlike the INTEGER Mjera in the item tables above, so an old numeric
            ' 2 is stored as the text '2'. IDNarudzbenica, IDArtikal, Naziv and Kolicina must be
            ' non-NULL.
            Case "NarudzbenicaArtikli"
                dbKomanda.CommandText = "ALTER TABLE [main].[NarudzbenicaArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_NarudzbenicaArtikli];" & _
                          "CREATE TABLE [main].[NarudzbenicaArtikli] ([IDNarudzbenica] INTEGER NOT NULL ,[IDArtikal] INTEGER NOT NULL  DEFAULT (-1) ,[Sifra] TEXT,[Naziv] TEXT NOT NULL ,[Kolicina] DECIMAL NOT NULL ,[NabCijena] DECIMAL,[DodatniTekst] TEXT,[rbr] INTEGER,[Mjera] TEXT);" & _
                              "INSERT INTO [main].[NarudzbenicaArtikli] SELECT [IDNarudzbenica],[IDArtikal],[Sifra],[Naziv],[Kolicina],[NabCijena],[DodatniTekst],[rbr],[Mjera] FROM [main].[oXHFcGcd04oXHFcGcd04_NarudzbenicaArtikli];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_NarudzbenicaArtikli]"
                dbKomanda.ExecuteNonQuery()

            ' Normativ keeps three columns, all NOT NULL, so an old row without a Sifra or Naziv
            ' stops the copy. IDs are copied unchanged.
            Case "Normativ"
                dbKomanda.CommandText = "ALTER TABLE [main].[Normativ] RENAME TO [oXHFcGcd04oXHFcGcd04_Normativ];" & _
                           "CREATE TABLE [main].[Normativ] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Sifra] TEXT NOT NULL ,[Naziv] TEXT NOT NULL );" & _
                              "INSERT INTO [main].[Normativ] SELECT [ID],[Sifra],[Naziv] FROM [main].[oXHFcGcd04oXHFcGcd04_Normativ];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Normativ]"
                dbKomanda.ExecuteNonQuery()

            ' All seven columns of NormativArtikli are NOT NULL, Rabat included. Every old row
            ' needs a value in each of them for the rebuild to finish.
            Case "NormativArtikli"
                dbKomanda.CommandText = "ALTER TABLE [main].[NormativArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_NormativArtikli];" & _
                           "CREATE TABLE [main].[NormativArtikli] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDNormativ] INTEGER NOT NULL ,[IDArtikal] INTEGER NOT NULL ,[Artikal] INTEGER NOT NULL ,[Kolicina] DECIMAL NOT NULL ,[Rabat] DECIMAL NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                              "INSERT INTO [main].[NormativArtikli] SELECT [ID],[IDNormativ],[IDArtikal],[Artikal],[Kolicina],[Rabat],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_NormativArtikli];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_NormativArtikli]"
                dbKomanda.ExecuteNonQuery()

            ' Of the seven columns in NormativPravi, only IDFond may be NULL. Old rows lacking
            ' IDPorez, IDMjera or Cijena make the INSERT fail.
            Case "NormativPravi"
                dbKomanda.CommandText = "ALTER TABLE [main].[NormativPravi] RENAME TO [oXHFcGcd04oXHFcGcd04_NormativPravi];" & _
                           "CREATE TABLE [main].[NormativPravi] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Sifra] TEXT NOT NULL ,[Naziv] TEXT NOT NULL ,[IDPorez] INTEGER NOT NULL ,[IDMjera] INTEGER NOT NULL ,[Cijena] DECIMAL NOT NULL ,[IDFond] INTEGER);" & _
                              "INSERT INTO [main].[NormativPravi] SELECT [ID],[Sifra],[Naziv],[IDPorez],[IDMjera],[Cijena],[IDFond] FROM [main].[oXHFcGcd04oXHFcGcd04_NormativPravi];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_NormativPravi]"
                dbKomanda.ExecuteNonQuery()

            ' NormativPraviArtikli has the NormativArtikli layout without Rabat, six columns in
            ' all and every one NOT NULL.
            Case "NormativPraviArtikli"
                dbKomanda.CommandText = "ALTER TABLE [main].[NormativPraviArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_NormativPraviArtikli];" & _
                           "CREATE TABLE [main].[NormativPraviArtikli] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDNormativ] INTEGER NOT NULL ,[IDArtikal] INTEGER NOT NULL ,[Artikal] INTEGER NOT NULL ,[Kolicina] DECIMAL NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                              "INSERT INTO [main].[NormativPraviArtikli] SELECT [ID],[IDNormativ],[IDArtikal],[Artikal],[Kolicina],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_NormativPraviArtikli];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_NormativPraviArtikli]"
                dbKomanda.ExecuteNonQuery()
            ' Operateri copies 11 columns. ID, Ime, Sifra and Lozinka are NOT NULL. Ovlast and
            ' Aktivan default to 1 but are nullable and copied, so a stored NULL stays NULL rather
            ' than becoming 1.
            Case "Operateri"
                dbKomanda.CommandText = "ALTER TABLE [main].[Operateri] RENAME TO [oXHFcGcd04oXHFcGcd04_Operateri];" & _
                           "CREATE TABLE [main].[Operateri] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Ime] TEXT NOT NULL ,[Sifra] TEXT NOT NULL ,[Lozinka] TEXT NOT NULL ,[Mail] TEXT,[Telefon] TEXT,[Mail1] TEXT,[Telefon1] TEXT,[Ovlasti] TEXT,[Ovlast] INTEGER DEFAULT (1) ,[Aktivan] INTEGER DEFAULT (1) );" & _
                              "INSERT INTO [main].[Operateri] SELECT [ID],[Ime],[Sifra],[Lozinka],[Mail],[Telefon],[Mail1],[Telefon1],[Ovlasti],[Ovlast],[Aktivan] FROM [main].[oXHFcGcd04oXHFcGcd04_Operateri];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Operateri]"
                dbKomanda.ExecuteNonQuery()


            ' Among the 17 columns of Partneri, only ID carries a constraint. The copy can fail
            ' only on the key, for example when two old rows share an ID, which breaks the
            ' uniqueness of the INTEGER PRIMARY KEY.
            Case "Partneri"
                dbKomanda.CommandText = "ALTER TABLE [main].[Partneri] RENAME TO [oXHFcGcd04oXHFcGcd04_Partneri];" & _
                           "CREATE TABLE [main].[Partneri] ([ID] INTEGER PRIMARY KEY ,[Rabat] DECIMAL,[Adresa] TEXT,[Kontakt] TEXT,[mail] TEXT,[MB] TEXT,[Mjesto] TEXT,[Naziv] TEXT,[Posta] TEXT,[Tel] TEXT,[Tel1] TEXT,[Ziro] TEXT,[OIB] TEXT,[Dodatno] TEXT,[WebAdresa] TEXT,[Drzava] TEXT,[IDGrupa] INTEGER);" & _
                              "INSERT INTO [main].[Partneri] SELECT [ID],[Rabat],[Adresa],[Kontakt],[mail],[MB],[Mjesto],[Naziv],[Posta],[Tel],[Tel1],[Ziro],[OIB],[Dodatno],[WebAdresa],[Drzava],[IDGrupa] FROM [main].[oXHFcGcd04oXHFcGcd04_Partneri];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Partneri]"
                dbKomanda.ExecuteNonQuery()

            ' PartneriKontakti requires Ime and IDPartner in every old row. Email and Telefoni may
            ' be NULL.
            Case "PartneriKontakti"
                dbKomanda.CommandText = "ALTER TABLE [main].[PartneriKontakti] RENAME TO [oXHFcGcd04oXHFcGcd04_PartneriKontakti];" & _
                           "CREATE TABLE [main].[PartneriKontakti] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Ime] TEXT NOT NULL ,[Email] TEXT,[Telefoni] TEXT,[IDPartner] INTEGER NOT NULL );" & _
                              "INSERT INTO [main].[PartneriKontakti] SELECT [ID],[Ime],[Email],[Telefoni],[IDPartner] FROM [main].[oXHFcGcd04oXHFcGcd04_PartneriKontakti];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_PartneriKontakti]"
                dbKomanda.ExecuteNonQuery()


            ' In PeriodOsnovni, every column except IDDokument is NOT NULL. IDPeriod's default of
            ' -1 does not replace a stored NULL during the copy.
            Case "PeriodOsnovni"
                dbKomanda.CommandText = "ALTER TABLE [main].[PeriodOsnovni] RENAME TO [oXHFcGcd04oXHFcGcd04_PeriodOsnovni];" & _
                           "CREATE TABLE [main].[PeriodOsnovni] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDPeriod] INTEGER NOT NULL  DEFAULT (-1) ,[IDPartner] INTEGER NOT NULL ,[Odgoda] INTEGER NOT NULL ,[DatumIzvrsen] DATETIME NOT NULL ,[IDDokument] INTEGER,[VrstaDokumenta] INTEGER NOT NULL );" & _
                              "INSERT INTO [main].[PeriodOsnovni] SELECT [ID],[IDPeriod],[IDPartner],[Odgoda],[DatumIzvrsen],[IDDokument],[VrstaDokumenta] FROM [main].[oXHFcGcd04oXHFcGcd04_PeriodOsnovni];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_PeriodOsnovni]"
                dbKomanda.ExecuteNonQuery()


            ' PeriodOsnovniArtikli has both IDArtikal and artikal, which are distinct names.
            ' SQLite compares column names without regard to case, so a second column spelled
            ' Artikal could not be added next to artikal. DodatniTekst is the only nullable
            ' column.
            Case "PeriodOsnovniArtikli"
                dbKomanda.CommandText = "ALTER TABLE [main].[PeriodOsnovniArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_PeriodOsnovniArtikli];" & _
                           "CREATE TABLE [main].[PeriodOsnovniArtikli] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDPeriodOsnovni] INTEGER NOT NULL ,[IDArtikal] INTEGER NOT NULL ,[artikal] INTEGER NOT NULL ,[Kolicina] DECIMAL NOT NULL ,[RabatPosto] DECIMAL NOT NULL ,[rbr] INTEGER NOT NULL ,[DodatniTekst] TEXT);" & _
                              "INSERT INTO [main].[PeriodOsnovniArtikli] SELECT [ID],[IDPeriodOsnovni],[IDArtikal],[artikal],[Kolicina],[RabatPosto],[rbr],[DodatniTekst] FROM [main].[oXHFcGcd04oXHFcGcd04_PeriodOsnovniArtikli];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_PeriodOsnovniArtikli]"
                dbKomanda.ExecuteNonQuery()


            ' Periodicni copies 16 columns. Only DodatniTekstArtikli, DatumDo and IDOperater may
            ' be NULL, and the rest must hold values in every old row.
            Case "Periodicni"
                dbKomanda.CommandText = "ALTER TABLE [main].[Periodicni] RENAME TO [oXHFcGcd04oXHFcGcd04_Periodicni];" & _
                          "CREATE TABLE [main].[Periodicni] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Datum] DATETIME NOT NULL ,[BrojIzvrsiti] INTEGER NOT NULL ,[OpcijaRate] INTEGER NOT NULL ,[SDUM] INTEGER NOT NULL ,[SBD] INTEGER NOT NULL ,[SBDV] INTEGER NOT NULL ,[SDUMK] INTEGER NOT NULL ,[SDUMD] INTEGER NOT NULL ,[BoolArtikliTekst] INTEGER NOT NULL  DEFAULT (0) ,[DodatniTekstArtikli] TEXT,[DatumDo] DATETIME,[TrenutniStatus] INTEGER NOT NULL  DEFAULT (1) ,[PutaIzvrsen] INTEGER NOT NULL  DEFAULT (1) ,[OpcijaZavrsetak] INTEGER NOT NULL  DEFAULT (0) ,[IDOperater] INTEGER DEFAULT (-1) );" & _
                              "INSERT INTO [main].[Periodicni] SELECT [ID],[Datum],[BrojIzvrsiti],[OpcijaRate],[SDUM],[SBD],[SBDV],[SDUMK],[SDUMD],[BoolArtikliTekst],[DodatniTekstArtikli],[DatumDo],[TrenutniStatus],[PutaIzvrsen],[OpcijaZavrsetak],[IDOperater] FROM [main].[oXHFcGcd04oXHFcGcd04_Periodicni];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Periodicni]"
                dbKomanda.ExecuteNonQuery()


            ' A, R, G and B in Planer are INTEGER columns. Text such as '255' in an old row is
            ' stored as the integer 255. DatumOd, DatumDo and Vrsta are NOT NULL.
            Case "Planer"
                dbKomanda.CommandText = "ALTER TABLE [main].[Planer] RENAME TO [oXHFcGcd04oXHFcGcd04_Planer];" & _
                         "CREATE TABLE [main].[Planer] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[DatumOd] DATETIME NOT NULL ,[DatumDo] DATETIME NOT NULL ,[Tekst] TEXT,[A] INTEGER,[R] INTEGER,[G] INTEGER,[B] INTEGER,[Vrsta] INTEGER NOT NULL  DEFAULT (0) );" & _
                            "INSERT INTO [main].[Planer] SELECT [ID],[DatumOd],[DatumDo],[Tekst],[A],[R],[G],[B],[Vrsta] FROM [main].[oXHFcGcd04oXHFcGcd04_Planer];" & _
                            "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Planer]"
                dbKomanda.ExecuteNonQuery()

            ' PonudaArtikli follows the 21-column item layout, with IDPonuda at position 18 and ID
            ' at position 16. Skonto and SkontoPosto must already exist in the old table.
            Case "PonudaArtikli"
                dbKomanda.CommandText = "ALTER TABLE [main].[PonudaArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_PonudaArtikli];" & _
                         "CREATE TABLE [main].[PonudaArtikli] ([artikal] INTEGER,[rbr] INTEGER,[Mjera] INTEGER,[Ukupno] DECIMAL,[PorezIznos] DECIMAL,[PorezStopa] DECIMAL,[TBP] INTEGER,[Cijena] DECIMAL,[Rabat] DECIMAL,[RabatPosto] DECIMAL,[NabCijena] DECIMAL,[CijenaNabava] DECIMAL,[Kolicina] DECIMAL,[Naziv] TEXT,[Sifra] TEXT,[ID] INTEGER PRIMARY KEY ,[IDArtikal] INTEGER,[IDPonuda] INTEGER,[DodatniTekst] TEXT, Skonto DECIMAL DEFAULT 0, SkontoPosto DECIMAL DEFAULT 0);" & _
                            "INSERT INTO [main].[PonudaArtikli] SELECT [artikal],[rbr],[Mjera],[Ukupno],[PorezIznos],[PorezStopa],[TBP],[Cijena],[Rabat],[RabatPosto],[NabCijena],[CijenaNabava],[Kolicina],[Naziv],[Sifra],[ID],[IDArtikal],[IDPonuda],[DodatniTekst], Skonto, SkontoPosto FROM [main].[oXHFcGcd04oXHFcGcd04_PonudaArtikli];" & _
                            "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_PonudaArtikli]"
                dbKomanda.ExecuteNonQuery()

            ' PonudaDostavnice has three NOT NULL columns and no key, so copied rows get new
            ' hidden rowids and duplicates are kept.
            Case "PonudaDostavnice"
                dbKomanda.CommandText = "ALTER TABLE [main].[PonudaDostavnice] RENAME TO [oXHFcGcd04oXHFcGcd04_PonudaDostavnice];" & _
                          "CREATE TABLE [main].[PonudaDostavnice] ([IDPonuda] INTEGER NOT NULL ,[IDDostavnica] INTEGER NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                           "INSERT INTO [main].[PonudaDostavnice] SELECT [IDPonuda],[IDDostavnica],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_PonudaDostavnice];" & _
                           "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_PonudaDostavnice]"
                dbKomanda.ExecuteNonQuery()

            ' Ponude copies 21 columns, with ID third and Skonto last. IspisJezik, Jedinica, Tecaj
            ' and Kvacica must be non-NULL in the old rows.
            Case "Ponude"
                dbKomanda.CommandText = "ALTER TABLE [main].[Ponude] RENAME TO [oXHFcGcd04oXHFcGcd04_Ponude];" & _
                             "CREATE TABLE [main].[Ponude] ([storno] INTEGER,[Datum] DATETIME,[ID] INTEGER PRIMARY KEY ,[Iznos] DECIMAL,[Odgoda] INTEGER,[Partner] INTEGER,[Porez] DECIMAL,[Sveukupno] DECIMAL,[Ukupno] DECIMAL,[Broj] INTEGER,[Rabat] DECIMAL,[BrojDodatno] TEXT,[Komentar] TEXT,[IspisJezik] INTEGER NOT NULL  DEFAULT (0) ,[IDValuta] INTEGER,[Jedinica] DECIMAL NOT NULL  DEFAULT (1) ,[Tecaj] DECIMAL NOT NULL  DEFAULT (1) ,[Kvacica] INTEGER NOT NULL  DEFAULT (0) ,[IDOperater] INTEGER DEFAULT (-1) ,[Izradio] TEXT, Skonto DECIMAL DEFAULT 0);" & _
                                "INSERT INTO [main].[Ponude] SELECT [storno],[Datum],[ID],[Iznos],[Odgoda],[Partner],[Porez],[Sveukupno],[Ukupno],[Broj],[Rabat],[BrojDodatno],[Komentar],[IspisJezik],[IDValuta],[Jedinica],[Tecaj],[Kvacica],[IDOperater],[Izradio], Skonto FROM [main].[oXHFcGcd04oXHFcGcd04_Ponude];" & _
                                "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Ponude]"
                dbKomanda.ExecuteNonQuery()

            ' The INSERT for Porezi names four target columns and leaves out Osnovni. Every copied
            ' row therefore gets Osnovni 0 from its default, whatever the old table held, and the
            ' old table need not have that column. Stopa1 is copied explicitly, so an old NULL
            ' there fails the NOT NULL rule instead of falling back to 0.
            Case "Porezi"
                dbKomanda.CommandText = "ALTER TABLE [main].[Porezi] RENAME TO [oXHFcGcd04oXHFcGcd04_Porezi];" & _
                         "CREATE TABLE [main].[Porezi] ([ID] INTEGER PRIMARY KEY ,[Naziv] TEXT,[Stopa] DECIMAL,[Stopa1] DECIMAL NOT NULL  DEFAULT (0),[Osnovni] INTEGER NOT NULL  DEFAULT (0) );" & _
                            "INSERT INTO [main].[Porezi] ( [ID],[Naziv],[Stopa],[Stopa1]) SELECT [ID],[Naziv],[Stopa],[Stopa1] FROM [main].[oXHFcGcd04oXHFcGcd04_Porezi];" & _
                            "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Porezi]"
                dbKomanda.ExecuteNonQuery()


            ' PovratDobavljaciArtikli copies 10 columns, with ID in fourth place. None of them is
            ' NOT NULL, so only the key can make the copy fail.
            Case "PovratDobavljaciArtikli"
                dbKomanda.CommandText = "ALTER TABLE [main].[PovratDobavljaciArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_PovratDobavljaciArtikli];" & _
                           "CREATE TABLE [main].[PovratDobavljaciArtikli] ([ProdCijena] DECIMAL,[NabCijena] DECIMAL,[Kolicina] DECIMAL,[ID] INTEGER PRIMARY KEY ,[IDArtikal] INTEGER,[IDPovrat] INTEGER,[Mjera] INTEGER,[Naziv] TEXT,[rbr] INTEGER,[Sifra] TEXT);" & _
                              "INSERT INTO [main].[PovratDobavljaciArtikli] SELECT [ProdCijena],[NabCijena],[Kolicina],[ID],[IDArtikal],[IDPovrat],[Mjera],[Naziv],[rbr],[Sifra] FROM [main].[oXHFcGcd04oXHFcGcd04_PovratDobavljaciArtikli];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_PovratDobavljaciArtikli]"
                dbKomanda.ExecuteNonQuery()


            ' PovratDobavljacima keeps eight columns, with ID fifth. IDOperater's default of -1
            ' appears only in rows inserted later without it.
            Case "PovratDobavljacima"
                dbKomanda.CommandText = "ALTER TABLE [main].[PovratDobavljacima] RENAME TO [oXHFcGcd04oXHFcGcd04_PovratDobavljacima];" & _
                              "CREATE TABLE [main].[PovratDobavljacima] ([NabavaUkupno] DECIMAL,[ProdajaUkupno] DECIMAL,[Broj] INTEGER,[Datum] DATETIME,[ID] INTEGER PRIMARY KEY ,[Partner] INTEGER,[storno] INTEGER,[IDOperater] INTEGER DEFAULT (-1) );" & _
                                "INSERT INTO [main].[PovratDobavljacima] SELECT [NabavaUkupno],[ProdajaUkupno],[Broj],[Datum],[ID],[Partner],[storno],[IDOperater] FROM [main].[oXHFcGcd04oXHFcGcd04_PovratDobavljacima];" & _
                                "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_PovratDobavljacima]"
                dbKomanda.ExecuteNonQuery()


            ' PovratKupciArtikli has exactly the same 10-column layout as PovratDobavljaciArtikli,
            ' with its own scratch name.
            Case "PovratKupciArtikli"
                dbKomanda.CommandText = "ALTER TABLE [main].[PovratKupciArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_PovratKupciArtikli];" & _
                               "CREATE TABLE [main].[PovratKupciArtikli] ([ProdCijena] DECIMAL,[NabCijena] DECIMAL,[Kolicina] DECIMAL,[ID] INTEGER PRIMARY KEY ,[IDArtikal] INTEGER,[IDPovrat] INTEGER,[Mjera] INTEGER,[Naziv] TEXT,[rbr] INTEGER,[Sifra] TEXT);" & _
                                  "INSERT INTO [main].[PovratKupciArtikli] SELECT [ProdCijena],[NabCijena],[Kolicina],[ID],[IDArtikal],[IDPovrat],[Mjera],[Naziv],[rbr],[Sifra] FROM [main].[oXHFcGcd04oXHFcGcd04_PovratKupciArtikli];" & _
                                  "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_PovratKupciArtikli]"
                dbKomanda.ExecuteNonQuery()

            ' PovratKupcima copies 12 columns, with ID eighth. Temelj defaults to 0 but is copied,
            ' so stored NULLs remain NULL.
            Case "PovratKupcima"
                dbKomanda.CommandText = "ALTER TABLE [main].[PovratKupcima] RENAME TO [oXHFcGcd04oXHFcGcd04_PovratKupcima];" & _
                               "CREATE TABLE [main].[PovratKupcima] ([DatumFaktura] DATETIME,[BrojFaktura] TEXT,[IDFaktura] INTEGER,[NabavaUkupno] DECIMAL,[ProdajaUkupno] DECIMAL,[Broj] INTEGER,[Datum] DATETIME,[ID] INTEGER PRIMARY KEY ,[Partner] INTEGER,[storno] INTEGER,[Temelj] INTEGER DEFAULT (0) ,[IDOperater] INTEGER DEFAULT (-1) );" & _
                                  "INSERT INTO [main].[PovratKupcima] SELECT [DatumFaktura],[BrojFaktura],[IDFaktura],[NabavaUkupno],[ProdajaUkupno],[Broj],[Datum],[ID],[Partner],[storno],[Temelj],[IDOperater] FROM [main].[oXHFcGcd04oXHFcGcd04_PovratKupcima];" & _
                                  "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_PovratKupcima]"
                dbKomanda.ExecuteNonQuery()

            ' ProdajaRate copies 15 columns. Only DodatniTekstArtikli and IDOperater may be NULL,
            ' and UvecanjePosto, VrstaDokumenta and TrenutniStatus need stored values despite
            ' their defaults.
            Case "ProdajaRate"
                dbKomanda.CommandText = "ALTER TABLE [main].[ProdajaRate] RENAME TO [oXHFcGcd04oXHFcGcd04_ProdajaRate];" & _
                                 "CREATE TABLE [main].[ProdajaRate] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Datum] DATETIME NOT NULL ,[BrojRata] INTEGER NOT NULL ,[OpcijaRate] INTEGER NOT NULL ,[SDUM] INTEGER NOT NULL ,[SBD] INTEGER NOT NULL ,[SBDV] INTEGER NOT NULL ,[SDUMK] INTEGER NOT NULL ,[SDUMD] INTEGER NOT NULL ,[BoolArtikliTekst] INTEGER NOT NULL  DEFAULT (0) ,[DodatniTekstArtikli] TEXT,[UvecanjePosto] DECIMAL NOT NULL  DEFAULT (0) ,[VrstaDokumenta] INTEGER NOT NULL  DEFAULT (0) ,[TrenutniStatus] INTEGER NOT NULL  DEFAULT (1) ,[IDOperater] INTEGER DEFAULT (-1) );" & _
                                    "INSERT INTO [main].[ProdajaRate] SELECT [ID],[Datum],[BrojRata],[OpcijaRate],[SDUM],[SBD],[SBDV],[SDUMK],[SDUMD],[BoolArtikliTekst],[DodatniTekstArtikli],[UvecanjePosto],[VrstaDokumenta],[TrenutniStatus],[IDOperater] FROM [main].[oXHFcGcd04oXHFcGcd04_ProdajaRate];" & _
                                    "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_ProdajaRate]"
                dbKomanda.ExecuteNonQuery()


            ' The copy supplies every ID, so the default on the Rate key plays no part in the
            ' rebuild. DatumIzvrsen and IDDokument are the only nullable columns.
            Case "Rate"
                dbKomanda.CommandText = "ALTER TABLE [main].[Rate] RENAME TO [oXHFcGcd04oXHFcGcd04_Rate];" & _
                                 "CREATE TABLE [main].[Rate] ([ID] INTEGER PRIMARY KEY  NOT NULL  DEFAULT (1) ,[IDProdajaRate] INTEGER NOT NULL ,[Rata] INTEGER NOT NULL ,[DatumZadan] DATETIME NOT NULL ,[DatumIzvrsen] DATETIME,[IDDokument] INTEGER,[Iznos] DECIMAL NOT NULL ,[VrstaDokumenta] INTEGER NOT NULL );" & _
                                    "INSERT INTO [main].[Rate] SELECT [ID],[IDProdajaRate],[Rata],[DatumZadan],[DatumIzvrsen],[IDDokument],[Iznos],[VrstaDokumenta] FROM [main].[oXHFcGcd04oXHFcGcd04_Rate];" & _
                                    "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Rate]"
                dbKomanda.ExecuteNonQuery()

            ' All nine columns of RateOsnovni are NOT NULL, so every old row must be complete for
            ' the rebuild to finish.
            Case "RateOsnovni"
                dbKomanda.CommandText = "ALTER TABLE [main].[RateOsnovni] RENAME TO [oXHFcGcd04oXHFcGcd04_RateOsnovni];" & _
                                 "CREATE TABLE [main].[RateOsnovni] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDProdajaRate] INTEGER NOT NULL  DEFAULT (-1) ,[IDPartner] INTEGER NOT NULL ,[Iznos] DECIMAL NOT NULL ,[Rabat] DECIMAL NOT NULL ,[Ukupno] DECIMAL NOT NULL ,[Porez] DECIMAL NOT NULL ,[Sveukupno] DECIMAL NOT NULL ,[Odgoda] NUERIC NOT NULL );" & _
                                    "INSERT INTO [main].[RateOsnovni] SELECT [ID],[IDProdajaRate],[IDPartner],[Iznos],[Rabat],[Ukupno],[Porez],[Sveukupno],[Odgoda] FROM [main].[oXHFcGcd04oXHFcGcd04_RateOsnovni];" & _
                                    "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_RateOsnovni]"
                dbKomanda.ExecuteNonQuery()

            ' RateOsnovniArtikli copies 16 columns, and only DodatniTekst may be NULL. Cijena,
            ' PorezPosto and the other DECIMAL columns convert numeric text to numbers, as in the
            ' tables above.
            Case "RateOsnovniArtikli"
                dbKomanda.CommandText = "ALTER TABLE [main].[RateOsnovniArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_RateOsnovniArtikli];" & _
                                 "CREATE TABLE [main].[RateOsnovniArtikli] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDRateOsnovni] INTEGER NOT NULL ,[IDArtikal] INTEGER NOT NULL ,[artikal] INTEGER NOT NULL ,[CijenaNabava] DECIMAL NOT NULL ,[NabCijena] DECIMAL NOT NULL ,[Kolicina] DECIMAL NOT NULL ,[Rabat] DECIMAL NOT NULL ,[RabatPosto] DECIMAL NOT NULL ,[Cijena] DECIMAL NOT NULL ,[TBP] INTEGER NOT NULL ,[PorezPosto] DECIMAL NOT NULL ,[PorezIznos] DECIMAL NOT NULL ,[Ukupno] DECIMAL NOT NULL ,[rbr] INTEGER NOT NULL ,[DodatniTekst] TEXT);" & _
                                    "INSERT INTO [main].[RateOsnovniArtikli] SELECT [ID],[IDRateOsnovni],[IDArtikal],[artikal],[CijenaNabava],[NabCijena],[Kolicina],[Rabat],[RabatPosto],[Cijena],[TBP],[PorezPosto],[PorezIznos],[Ukupno],[rbr],[DodatniTekst] FROM [main].[oXHFcGcd04oXHFcGcd04_RateOsnovniArtikli];" & _
                                    "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_RateOsnovniArtikli]"
                dbKomanda.ExecuteNonQuery()


            ' RateOsnovniArtikliNormativ has five NOT NULL columns and no key, so copied rows
            ' receive new hidden rowids.
            Case "RateOsnovniArtikliNormativ"
                dbKomanda.CommandText = "ALTER TABLE [main].[RateOsnovniArtikliNormativ] RENAME TO [oXHFcGcd04oXHFcGcd04_RateOsnovniArtikliNormativ];" & _
                                 "CREATE TABLE [main].[RateOsnovniArtikliNormativ] ([IDRateOsnovniArtikli] INTEGER NOT NULL ,[IDArtikal] INTEGER NOT NULL ,[Kolicina] DECIMAL NOT NULL ,[artikal] INTEGER NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                                    "INSERT INTO [main].[RateOsnovniArtikliNormativ] SELECT [IDRateOsnovniArtikli],[IDArtikal],[Kolicina],[artikal],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_RateOsnovniArtikliNormativ];" & _
                                    "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_RateOsnovniArtikliNormativ]"
                dbKomanda.ExecuteNonQuery()

            ' All five columns of Tecaj are NOT NULL. Jedinica and Iznos are DECIMAL, so a text
            ' '7.5' copied from the old table is stored as the number 7.5.
            Case "Tecaj"
                dbKomanda.CommandText = "ALTER TABLE [main].[Tecaj] RENAME TO [oXHFcGcd04oXHFcGcd04_Tecaj];" & _
                                 "CREATE TABLE [main].[Tecaj] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDValuta] INTEGER NOT NULL ,[Datum] DATETIME NOT NULL ,[Jedinica] DECIMAL NOT NULL ,[Iznos] DECIMAL NOT NULL );" & _
                                    "INSERT INTO [main].[Tecaj] SELECT [ID],[IDValuta],[Datum],[Jedinica],[Iznos] FROM [main].[oXHFcGcd04oXHFcGcd04_Tecaj];" & _
                                    "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Tecaj]"
                dbKomanda.ExecuteNonQuery()

            ' UFakture copies 24 columns, with ID seventh. Jedinica and Tecaj are the only NOT
            ' NULL columns besides the key.
            Case "UFakture"
                dbKomanda.CommandText = "ALTER TABLE [main].[UFakture] RENAME TO [oXHFcGcd04oXHFcGcd04_UFakture];" & _
                             "CREATE TABLE [main].[UFakture] ([Rabat] DECIMAL,[Kupovni] DECIMAL,[ProdajaUkupno] DECIMAL,[DobavljacBroj] TEXT,[Broj] INTEGER,[Datum] DATETIME,[ID] INTEGER PRIMARY KEY ,[Odgoda] INTEGER,[Partner] INTEGER,[storno] INTEGER,[Sveukupno] DECIMAL,[Placeno] INTEGER DEFAULT (0) ,[PlacenoDatum] DATETIME,[Komentar] TEXT,[Ukupno] DECIMAL,[Porez] DECIMAL,[IDValuta] INTEGER,[Jedinica] DECIMAL NOT NULL  DEFAULT (1) ,[Tecaj] DECIMAL NOT NULL  DEFAULT (1) ,[IDNacPlac] INTEGER DEFAULT (0) ,[IDDostavnicaDobavljaca] INTEGER,[IDOperater] INTEGER DEFAULT (-1) ,[Ovisni] DECIMAL DEFAULT (0) ,[Izradio] TEXT);" & _
                                "INSERT INTO [main].[UFakture] SELECT [Rabat],[Kupovni],[ProdajaUkupno],[DobavljacBroj],[Broj],[Datum],[ID],[Odgoda],[Partner],[storno],[Sveukupno],[Placeno],[PlacenoDatum],[Komentar],[Ukupno],[Porez],[IDValuta],[Jedinica],[Tecaj],[IDNacPlac],[IDDostavnicaDobavljaca],[IDOperater],[Ovisni],[Izradio] FROM [main].[oXHFcGcd04oXHFcGcd04_UFakture];" & _
                                "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_UFakture]"
                dbKomanda.ExecuteNonQuery()

            ' UFaktureArtikli copies 21 columns, with ID eighth. The artikal default of 1 does not
            ' fill copied rows, because artikal is selected explicitly.
            Case "UFaktureArtikli"
                dbKomanda.CommandText = "ALTER TABLE [main].[UFaktureArtikli] RENAME TO [oXHFcGcd04oXHFcGcd04_UFaktureArtikli];" & _
                             "CREATE TABLE [main].[UFaktureArtikli] ([Rabat] DECIMAL,[RabatPosto] DECIMAL,[Kupovna] DECIMAL,[ProdCijena] DECIMAL,[NabCijena] DECIMAL,[Kolicina] DECIMAL,[Grupa] INTEGER,[ID] INTEGER PRIMARY KEY ,[IDArtikal] INTEGER,[IDUFaktura] INTEGER,[Mjera] INTEGER,[Naziv] TEXT,[rbr] INTEGER,[Sifra] TEXT,[tbp] INTEGER,[artikal] INTEGER DEFAULT (1) ,[TBPNabava] INTEGER,[PorezNabava] DECIMAL,[PorezStopaNabava] DECIMAL,[Ovisni] DECIMAL DEFAULT (0) ,[IDSkladiste] INTEGER);" & _
                                "INSERT INTO [main].[UFaktureArtikli] SELECT [Rabat],[RabatPosto],[Kupovna],[ProdCijena],[NabCijena],[Kolicina],[Grupa],[ID],[IDArtikal],[IDUFaktura],[Mjera],[Naziv],[rbr],[Sifra],[tbp],[artikal],[TBPNabava],[PorezNabava],[PorezStopaNabava],[Ovisni],[IDSkladiste] FROM [main].[oXHFcGcd04oXHFcGcd04_UFaktureArtikli];" & _
                                "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_UFaktureArtikli]"
                dbKomanda.ExecuteNonQuery()

            ' UFakturePlacanje mirrors FakturePlacanje, with IDUFakture in place of IDFakture. All
            ' five columns are NOT NULL.
            Case "UFakturePlacanje"
                dbKomanda.CommandText = "ALTER TABLE [main].[UFakturePlacanje] RENAME TO [oXHFcGcd04oXHFcGcd04_UFakturePlacanje];" & _
                             "CREATE TABLE [main].[UFakturePlacanje] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[IDUFakture] INTEGER NOT NULL ,[Datum] DATETIM NOT NULL ,[Iznos] DECIMAL NOT NULL ,[rbr] INTEGER NOT NULL );" & _
                                "INSERT INTO [main].[UFakturePlacanje] SELECT [ID],[IDUFakture],[Datum],[Iznos],[rbr] FROM [main].[oXHFcGcd04oXHFcGcd04_UFakturePlacanje];" & _
                                "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_UFakturePlacanje]"
                dbKomanda.ExecuteNonQuery()

            ' Usluge copies nine columns with no NOT NULL rule besides the key, which keeps its
            ' stored values.
            Case "Usluge"
                dbKomanda.CommandText = "ALTER TABLE [main].[Usluge] RENAME TO [oXHFcGcd04oXHFcGcd04_Usluge];" & _
                             "CREATE TABLE [main].[Usluge] ([Cijena] DECIMAL,[Grupa] INTEGER,[ID] INTEGER PRIMARY KEY ,[Mjera] INTEGER,[Naziv] TEXT,[Sifra] TEXT,[tbp] INTEGER,[Dodatno] TEXT,[IDFond] INTEGER);" & _
                                "INSERT INTO [main].[Usluge] SELECT [Cijena],[Grupa],[ID],[Mjera],[Naziv],[Sifra],[tbp],[Dodatno],[IDFond] FROM [main].[oXHFcGcd04oXHFcGcd04_Usluge];" & _
                                "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Usluge]"
                dbKomanda.ExecuteNonQuery()


            ' All nine columns of Valute are NOT NULL. The text defaults on the four NazivIspis
            ' columns do not fill old NULLs, so such a row stops the copy.
            Case "Valute"
                dbKomanda.CommandText = "ALTER TABLE [main].[Valute] RENAME TO [oXHFcGcd04oXHFcGcd04_Valute];" & _
                             "CREATE TABLE [main].[Valute] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Sifra] TEXT NOT NULL ,[Naziv] TEXT NOT NULL ,[Oznaka] TEXT NOT NULL ,[Osnovna] INTEGER NOT NULL  DEFAULT (0) ,[NazivIspis] TEXT NOT NULL  DEFAULT ('') ,[PodNazivIspis] TEXT NOT NULL  DEFAULT ('') ,[NazivIspisMnozina] TEXT NOT NULL  DEFAULT ('') ,[PodNazivIspisMnozina] TEXT NOT NULL  DEFAULT ('') );" & _
                               "INSERT INTO [main].[Valute] SELECT [ID],[Sifra],[Naziv],[Oznaka],[Osnovna],[NazivIspis],[PodNazivIspis],[NazivIspisMnozina],[PodNazivIspisMnozina] FROM [main].[oXHFcGcd04oXHFcGcd04_Valute];" & _
                               "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Valute]"
                dbKomanda.ExecuteNonQuery()

            ' Zabiljeske requires ID, Rtf and Vrsta in every old row. Datum, IDPartner and
            ' IDOperater may be NULL.
            Case "Zabiljeske"
                dbKomanda.CommandText = "ALTER TABLE [main].[Zabiljeske] RENAME TO [oXHFcGcd04oXHFcGcd04_Zabiljeske];" & _
                             "CREATE TABLE [main].[Zabiljeske] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Rtf] TEXT NOT NULL ,[Datum] DATETIME,[IDPartner] INTEGER,[Vrsta] INTEGER NOT NULL  DEFAULT (0) ,[IDOperater] INTEGER DEFAULT (-1) );" & _
                              "INSERT INTO [main].[Zabiljeske] SELECT [ID],[Rtf],[Datum],[IDPartner],[Vrsta],[IDOperater] FROM [main].[oXHFcGcd04oXHFcGcd04_Zabiljeske];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Zabiljeske]"
                dbKomanda.ExecuteNonQuery()

            ' Zirac requires Ziro and Pocetno. Pocetno's default does not fill a stored NULL
            ' during the copy.
            Case "Zirac"
                dbKomanda.CommandText = "ALTER TABLE [main].[Zirac] RENAME TO [oXHFcGcd04oXHFcGcd04_Zirac];" & _
                              "CREATE TABLE [main].[Zirac] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Ziro] TEXT NOT NULL ,[Pocetno] DECIMAL NOT NULL  DEFAULT ('0') ,[Banka] TEXT,[DatumOtvoren] DATETIME);" & _
                            "INSERT INTO [main].[Zirac] SELECT [ID],[Ziro],[Pocetno],[Banka],[DatumOtvoren] FROM [main].[oXHFcGcd04oXHFcGcd04_Zirac];" & _
                            "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_Zirac]"
                dbKomanda.ExecuteNonQuery()

            ' ZiracPromet declares Datum as DATE, which gets NUMERIC affinity like DATETIME.
            ' Datum, Iznos, IDZirac and VrstaDokumenta must be non-NULL.
            Case "ZiracPromet"
                dbKomanda.CommandText = "ALTER TABLE [main].[ZiracPromet] RENAME TO [oXHFcGcd04oXHFcGcd04_ZiracPromet];" & _
                              "CREATE TABLE [main].[ZiracPromet] ([ID] INTEGER PRIMARY KEY  NOT NULL ,[Datum] DATE NOT NULL ,[Iznos] DECIMAL NOT NULL ,[IDDokument] INTEGER,[Vrsta] INTEGER,[Komentar] TEXT,[IDZirac] INTEGER NOT NULL ,[VrstaDokumenta] INTEGER NOT NULL  DEFAULT (0) );" & _
                              "INSERT INTO [main].[ZiracPromet] SELECT [ID],[Datum],[Iznos],[IDDokument],[Vrsta],[Komentar],[IDZirac],[VrstaDokumenta] FROM [main].[oXHFcGcd04oXHFcGcd04_ZiracPromet];" & _
                              "DROP TABLE [main].[oXHFcGcd04oXHFcGcd04_ZiracPromet]"
                dbKomanda.ExecuteNonQuery()
            ' Names with no branch end up here before any SQL is built. dbKomanda's CommandText
            ' keeps whatever it held before the call.
            Case Else
                ' False tells the caller that no rebuild happened for this name. It does not
                ' signal a database error, since those surface as exceptions from ExecuteNonQuery
                ' instead.
                Return False
        End Select
        ' This line is reached only after a matched branch's ExecuteNonQuery has returned without
        ' throwing. True therefore means all four statements for that table completed.
        Return True

    End Function

End Class
