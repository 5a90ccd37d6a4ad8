''' <summary>
''' The SQL Server helpers against MariaDB and the rules they rest on.
''' </summary>
Public Class HilfsklassenTests
    <Fact>
    Sub Sql_Server_Abfragen_liefern_Datenbanken_Tabellen_Groessen_und_Fehler()
        mariadb_testdaten()
        Ui(Sub()
               ' list_db returns user databases only; system schemas such as information_schema
               ' must not appear.
               Dim v_dbs = Class_h_db_sql_server.list_db("localhost", "", "", "", "").AsEnumerable.Select(Function(r) r("DATABASE_NAME").ToString)
               Assert.Contains("sqlb_shop", v_dbs)
               Assert.DoesNotContain("information_schema", v_dbs)
               ' RecoveryModel reports SIMPLE for an existing database and an empty string, not an
               ' exception, for an unknown one.
               Assert.Equal("SIMPLE", Class_h_db_sql_server.RecoveryModel("localhost", "", "sqlb_shop", "", ""))
               Assert.Equal("", Class_h_db_sql_server.RecoveryModel("localhost", "", "sqlb_fehlt", "", ""))
               Assert.True(Class_h_db_sql_server.log_size("localhost", "", "sqlb_shop", "", "") > 0)
               ' Each row of list_tables_with_size carries Server and Datenbank columns besides
               ' the table data. DataTable.Select with a filter picks sqlb_kunden.
               Dim v_kunden As DataRow = Class_h_db_sql_server.list_tables_with_size("localhost", "", "sqlb_shop", "", "").Select("TABLE_NAME = 'sqlb_kunden'")(0)
               Assert.Equal("TABLE|localhost|sqlb_shop", v_kunden("TABLE_TYPE") & "|" & v_kunden("Server") & "|" & v_kunden("Datenbank"))
               Assert.True(v_kunden("Data") > 0)
               ' db_size is text with exactly two decimals and an MB suffix, for example "0.05
               ' MB".
               Assert.Matches("^\d+\.\d\d MB$", Class_h_db_sql_server.list_db_info("localhost", "", "sqlb_shop", "", "").Rows(0)("db_size"))
               Assert.Equal(2, Class_h_db_sql_server.list_db_info_files("localhost", "", "sqlb_shop", "", "").Rows.Count)
               Assert.Contains("MariaDB", Class_h_db_sql_server.server_productname("localhost", "", "", ""))

               ' error_description is cleared first, so the Access denied text must come from this
               ' failing call, which returns Nothing instead of throwing.
               Class_h.error_description = ""
               Assert.Null(Class_h_db_sql_server.list_db("localhost", "", "", "niemand", "falsch"))
               Assert.Contains("Access denied", Class_h.error_description)
           End Sub)
    End Sub

    <Fact>
    Sub Versionstext_nennt_Ausgabe_Plattform_und_Service_Pack()
        ' The major and minor version pick the product name (11.0 gives 2012, 10.50 gives 2008
        ' R2). The long version string supplies edition and platform, and build 5058 of 11.0 is
        ' reported as SP2.
        Assert.Equal(" (SQL Server 2012 Express x64 SP2 / Ver. 11.0.5058)", Class_h_db_sql_server.server_version_text("11.0.5058", "Microsoft SQL Server 2012 - 11.0.5058.0 (X64) Express Edition"))
        Assert.Equal(" (SQL Server 2008 R2 x86 / Ver. 10.50.1600)", Class_h_db_sql_server.server_version_text("10.50.1600", "Microsoft SQL Server 2008 R2 (RTM) - 10.50.1600.1 (Intel X86)"))
        ' A version string with neither edition nor platform yields a text of a different shape,
        ' exactly as asserted here.
        Assert.Equal("SQL Server 2019 -  (Ver. 15.0.2000)", Class_h_db_sql_server.server_version_text("15.0.2000", "Microsoft SQL Server 2019 - 15.0.2000.5 (RTM)"))
    End Sub

    <Fact>
    Sub Ini_Eintrag_schreiben_meldet_Erfolg_und_aendert_den_genannten_Eintrag()
        Dim v_datei As String = Path.Combine(ordner_neu(), "test.ini")
        File.WriteAllText(v_datei, "drucker=Laser1" & vbCrLf & "port = 25" & vbCrLf)
        ' The key lookup ignores case and spaces around '=': "Port" finds "port = 25".
        Assert.True(Class_h.ini_schreiben(v_datei, "Port", "8080"))
        ' Read-back values come out lower-cased ("Laser1" gives "laser1"), and the drucker line is
        ' left in place.
        Assert.Equal("8080|laser1", Class_h.ini_einlesen(v_datei, "port") & "|" & Class_h.ini_einlesen(v_datei, "drucker"))
    End Sub

    <Fact>
    Sub Dauer_als_Text()
        ' Seconds are split into hours, minutes and seconds, and leading zero parts are left out:
        ' 3725 = 1×3600 + 2×60 + 5.
        Assert.Equal("45 Sek.", h_datum.sekunden_text(45))
        Assert.Equal("1 Min. 36 Sek.", h_datum.sekunden_text(96))
        Assert.Equal("1 Std. 2 Min. 5 Sek.", h_datum.sekunden_text(3725))
    End Sub
End Class
