''' <summary>
''' Checks the table creators on databases that each test drops and recreates, opening clsConnection
''' through Db and then calling Db.Create, which loads the listing with TablesSchema_SetDataTable
''' before TablesCreate makes or upgrades the tables. Results are read back from information_schema
''' or by selecting rows, which Db.Rows joins with a vertical bar per row. Execute wraps DB_EXECUTE
''' and fails the test with the SQL text as its message when a statement does not run. The cases
''' cover new tables, upgrades of existing ones, log-database layouts, the rows derived into
''' bohojalist, bh_latest and sinfo_lastymd, the choice of engine, and views.
''' </summary>
Public Class CreatorTests
    Private Shared Sub Execute(ByVal cls As syviRex.clsConnection, ByVal database As String, ByVal sql As String)
        Assert.True(syviRex.clsConnection.DB_EXECUTE(cls.Connection2, sql, database), sql)
    End Sub

    <Fact>
    Public Sub PublicCreatorMakesItsTableOnAnEmptyDatabase()
        Dim cls = Db.Open()
        Db.Fresh(cls, "cs2002")
        ' BhCreate is called on its own after the listing is loaded, which shows that one creator
        ' builds bh without going through TablesCreate.
        cls.TablesSchema_SetDataTable(cls.Connection2, "cs2002", {"bh"})
        cls.BhCreate(cls.Connection2, "cs2002", "bh")
        Assert.Contains("bh_chymd", Db.Columns(cls, "cs2002", "bh"))
        ' A fresh bh already has bh_enctype, so bh_pibojumin keeps an encrypted number whole.
        Dim encrypted As New String("x"c, 48)
        Execute(cls, "cs2002", "INSERT INTO bh (bh_chart, bh_chymd, bh_yuhyung, bh_pibojumin) VALUES ('A', '20240101', '00', '" & encrypted & "')")
        Assert.Equal({encrypted}, Db.Rows(cls, "cs2002", "SELECT bh_pibojumin FROM bh"))
        ' So does a fresh ibwhakin, with the ibwhakin_enctype its upgrade adds.
        Db.Create(cls, "cs2002", "ibwhakin")
        Execute(cls, "cs2002", "INSERT INTO ibwhakin (ibwhakin_num, ibwhakin_sujumin, ibwhakin_enctype) VALUES ('1', '" & encrypted & "', 'Y')")
        Assert.Equal({encrypted}, Db.Rows(cls, "cs2002", "SELECT ibwhakin_sujumin FROM ibwhakin"))
    End Sub

    <Fact>
    Public Sub UpgradeAddsMissingColumnsToATableTheCreatorNamesInMixedCase()
        Dim cls = Db.Open()
        Db.Fresh(cls, "cs2002")
        Db.Create(cls, "cs2002", "kiosk")
        ' The table is dropped down and Db.Create is run again on it, so the upgrade path has to
        ' add the dropped mixed-case columns back.
        Execute(cls, "cs2002", "ALTER TABLE kiosk DROP KioskVisit, DROP KioskBtemp, DROP KioskBweight, DROP KioskBtlocation, DROP KioskBwlocation, DROP KioskBwday")
        Db.Create(cls, "cs2002", "kiosk")
        ' The first argument is the superset: two of the six dropped columns, the first and the
        ' last, must be present again.
        Assert.Subset(New HashSet(Of String)(Db.Columns(cls, "cs2002", "kiosk")), New HashSet(Of String)({"KioskVisit", "KioskBwday"}))
    End Sub

    <Fact>
    Public Sub LogArgumentAndTnoteGiveTheLogLayoutOnlyInALogDatabase()
        Dim cls = Db.Open()
        Db.Fresh(cls, "cs2002", "cs2002log")
        ' The same three tables are made in both databases, so any difference in layout comes only
        ' from which database they are in.
        Db.Create(cls, "cs2002log", "jk", "tnote", "tnoteitem")
        Db.Create(cls, "cs2002", "jk", "tnote", "tnoteitem")

        Assert.Contains("jk_loguser", Db.Columns(cls, "cs2002log", "jk"))
        Assert.DoesNotContain("jk_loguser", Db.Columns(cls, "cs2002", "jk"))
        For Each table As String In {"tnote", "tnoteitem"}
            ' In the log database each of these tables gets five log columns ahead of id, while in
            ' cs2002 it has id alone.
            Assert.Equal({"log_id", "log_datetime", "log_gubun", "log_user", "log_computer", "id"}, Db.Columns(cls, "cs2002log", table))
            Assert.Equal({"id"}, Db.Columns(cls, "cs2002", table))
        Next
    End Sub

    <Fact>
    Public Sub GuardianTableTakesEachChartsNewestRowOnce()
        ' Setup199 "Y" is what brings snbaseinfo rows into bohojalist in this test.
        Dim cls = Db.Open("Y")
        Db.Fresh(cls, "cs2002")
        Db.Create(cls, "cs2002", "snbaseinfo", "it")
        ' Chart A has two snbaseinfo rows; the newer one, with sinfo_ymd 20240201, carries both
        ' guardians, and the older OldA row must not be written.
        Execute(cls, "cs2002", "INSERT INTO snbaseinfo (sinfo_itauto, sinfo_chart, sinfo_ibymd, sinfo_ymd, sinfo_guardianname, sinfo_guardiantel, sinfo_guardianname2, sinfo_guardiantel2) VALUES " &
                "(1, 'A', '20230101', '20240201', 'Kim', '010-1', 'Lee', '010-2'), (1, 'A', '20230101', '20230101', 'OldA', '', '', '')")
        ' Chart A also gets an it row (ItA), and chart B two rows, of which only the newer one,
        ' 20240301, fills the second guardian.
        Execute(cls, "cs2002", "INSERT INTO it (it_chart, it_ibymd, it_guardianname, it_guardiantel, it_guardianname2, it_guardiantel2) VALUES " &
                "('A', '20240101', 'ItA', '', '', ''), ('B', '20240301', '', '', 'Park', '010-3'), ('B', '20230301', 'OldB', '', '', '')")

        Db.Create(cls, "cs2002", "bohojalist")

        ' Only one row per chart is kept, so ItA never appears. B's kept row has only the second
        ' pair filled, and since seq counts filled pairs, Park gets 1. The empty bo_etc5 gives
        ' each row its trailing bar.
        Assert.Equal({"A|1|Kim|010-1|", "A|2|Lee|010-2|", "B|1|Park|010-3|"},
                     Db.Rows(cls, "cs2002", "SELECT bo_chart, bo_seq, bo_name, bo_tel, bo_etc5 FROM bohojalist ORDER BY bo_chart, bo_seq"))
    End Sub

    <Fact>
    Public Sub BhLatestHoldsTheNewestVisitOfEachChart()
        Dim cls = Db.Open()
        Db.Fresh(cls, "cs2002")
        Db.Create(cls, "cs2002", "bh")
        ' For chart A, bh_auto does not follow the date: the newest visit, 20240301, has bh_auto
        ' 2, and for chart B the newest, 20231231, has 4.
        Execute(cls, "cs2002", "INSERT INTO bh (bh_auto, bh_chart, bh_chymd) VALUES (1, 'A', '20240101'), (2, 'A', '20240301'), (3, 'A', '20240201'), (4, 'B', '20231231'), (5, 'B', '20230101')")

        Db.Create(cls, "cs2002", "bh_latest")

        ' A's highest bh_auto, 3, is not the row kept, so the newest row is chosen by bh_chymd.
        Assert.Equal({"A|2", "B|4"}, Db.Rows(cls, "cs2002", "SELECT bh_chart, bh_auto FROM bh_latest ORDER BY bh_chart"))
    End Sub

    <Fact>
    Public Sub AddingLastYmdEndsEachOlderRowTheDayBeforeTheNextOne()
        Dim cls = Db.Open()
        Db.Fresh(cls, "cs2002")
        ' snbaseinfo is built by hand without sinfo_lastymd, so the later Db.Create must add that
        ' column and fill it for the rows already there.
        Execute(cls, "cs2002", "CREATE TABLE snbaseinfo (sinfo_itauto BIGINT NOT NULL, sinfo_chart VARCHAR(8) NOT NULL, sinfo_ibymd VARCHAR(8) NOT NULL, sinfo_ymd VARCHAR(8) NOT NULL, sinfo_dccareper INTEGER NOT NULL, " &
                "PRIMARY KEY (sinfo_itauto, sinfo_chart, sinfo_ibymd, sinfo_ymd))")
        ' All four rows share itauto 7 and chart C; three have ibymd 20240101, with ymd 20240101,
        ' 20240301 and 20240501, and one has ibymd 20230101.
        Execute(cls, "cs2002", "INSERT INTO snbaseinfo VALUES (7, 'C', '20240101', '20240101', 0), (7, 'C', '20240101', '20240301', 0), (7, 'C', '20240101', '20240501', 0), (7, 'C', '20230101', '20240201', 0)")

        Db.Create(cls, "cs2002", "snbaseinfo")

        ' Within the 20240101 group each row ends the day before the next one: 20240301 less a day
        ' gives 20240229, since 2024 is a leap year, and 20240501 gives 20240430. The newest row,
        ' and the lone 20230101 row, get 99991231.
        Assert.Equal({"20240101|20240229", "20240201|99991231", "20240301|20240430", "20240501|99991231"},
                     Db.Rows(cls, "cs2002", "SELECT sinfo_ymd, sinfo_lastymd FROM snbaseinfo ORDER BY sinfo_ymd"))
    End Sub

    <Fact>
    Public Sub EngineIsAriaUnlessBaselistAsksForInnoDB()
        Dim cls = Db.Open()
        Db.Fresh(cls, "cs2002")
        Db.Create(cls, "cs2002", "baselist", "bh")
        ' jk is made through a second Open after this row is inserted and comes out InnoDB, while
        ' bh, made before the row existed, stays Aria.
        Execute(cls, "cs2002", "INSERT INTO baselist (bl_gubun) VALUES ('InnoDB사용')")
        Db.Create(Db.Open(), "cs2002", "jk")

        Assert.Equal({"bh|Aria", "jk|InnoDB"}, Db.Rows(cls, "information_schema", "SELECT TABLE_NAME, ENGINE FROM TABLES WHERE TABLE_SCHEMA = 'cs2002' AND TABLE_NAME IN ('bh', 'jk') ORDER BY TABLE_NAME"))
    End Sub

    <Fact>
    Public Sub ViewsAreBuiltOverTheirTables()
        Dim cls = Db.Open()
        Db.Fresh(cls, "cs2002")
        Db.Create(cls, "cs2002", "input", "js", "wj")
        ' viewwj comes from the listing through Db.Create, while the other views are built with
        ' ViewCreate, which names each view and its base table.
        Db.Create(cls, "cs2002", "viewwj")
        cls.ViewCreate(cls.WSREC, cls.Connection2, "cs2002", "view_input_header", "input")
        cls.ViewCreate(cls.WSREC, cls.Connection2, "cs2002", "view_input_data", "input")
        cls.ViewCreate(cls.WSREC, cls.Connection2, "cs2002", "view_jsdata", "js", "jinryo")
        ' Outside jinryo a view_js name builds nothing.
        cls.ViewCreate(cls.WSREC, cls.Connection2, "cs2002", "view_jsother", "js")

        Assert.Equal({"viewwj", "view_input_data", "view_input_header", "view_jsdata"},
                     Db.Rows(cls, "information_schema", "SELECT TABLE_NAME FROM VIEWS WHERE TABLE_SCHEMA = 'cs2002' ORDER BY TABLE_NAME"))
        Assert.Contains("in_var30", Db.Columns(cls, "cs2002", "view_input_header"))
        ' view_jsdata exposes seven js columns in this exact order, not the whole of js.
        Assert.Equal({"js_chart", "js_ymd", "js_weibgu", "js_jinchal", "js_dup", "js_skcode", "js_etc4"}, Db.Columns(cls, "cs2002", "view_jsdata"))
        ' viewwj has exactly the columns of wj, in the same order.
        Assert.Equal(Db.Columns(cls, "cs2002", "wj"), Db.Columns(cls, "cs2002", "viewwj"))
    End Sub
End Class
