Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Start, settings-file update, automatic run and report mail.
''' </summary>
Public Class LaufTests
    ''' <summary>
    ''' The assembly path is quoted because it is passed as one argument string to mono and may
    ''' contain spaces.
    ''' </summary>
    Private ReadOnly exe As String = """" & GetType(Form1).Assembly.Location & """"

    ''' <summary>
    ''' ausfuehren points MONO_EVENTLOG_TYPE at xordner/eventlog, so each event log entry becomes a
    ''' .log file below it. The array has one element per entry, and its length counts the entries.
    ''' </summary>
    Private Function eventlog(ByVal xordner As String) As String()
        Return Directory.GetFiles(Path.Combine(xordner, "eventlog"), "*.log", SearchOption.AllDirectories).Select(Function(x) File.ReadAllText(x)).ToArray
    End Function

    <Fact>
    Sub Start_ohne_Einstellungsdatei_meldet_den_Fehler_und_endet()
        Dim v_dir As String = ordner_neu()
        ' The missing settings file still gives exit code 0; the failure shows only in the event
        ' log.
        Assert.Equal(0, ausfuehren("mono", exe, v_dir, 60))
        Assert.Contains("Die Datei 'sqlbackup.mdb' wurde nicht gefunden.", String.Join("", eventlog(v_dir)))
    End Sub

    <Fact>
    Sub Start_bringt_eine_Einstellungsdatei_der_Vorversion_auf_Port_und_Version_und_meldet_OK()
        mariadb_testdaten()
        Dim v_an As String = "ok-" & Guid.NewGuid.ToString("N") & "@localhost"
        ' The file is made to look like version 0.22: the Port column is dropped and the version
        ' is set back. After the start, the asserts expect Port to be back and the version to be
        ' 0.23.
        Dim v_datei As String = einstellungen_neu("alter table backup drop column Port; update einstellungen set version = '0.22';" & mail_einstellungen(v_an) &
            "insert into backup (ID, active, server, Database, Backup_Folder) values (1, 1, 'localhost', 'sqlb_lager', '{dir}')")
        Assert.Equal(0, ausfuehren("mono", exe, Path.GetDirectoryName(v_datei), 90))
        Using cn As New SqliteConnection("Data Source=" & v_datei)
            cn.Open()
            Assert.Equal("0.23", New SqliteCommand("select version from einstellungen", cn).ExecuteScalar())
            ' count(Port) is 0 because the re-added column holds NULL in the existing row. The
            ' query would fail outright if the column were still missing.
            Assert.Equal(0L, New SqliteCommand("select count(Port) from backup", cn).ExecuteScalar())
        End Using
        Dim v_mail As String = mail_lesen(v_an)
        Assert.Contains("Subject: SQL Backup: OK", v_mail)
        ' The target path is joined with a backslash, so even on Linux the mail shows the folder
        ' followed by \sqlb_lager.bak.
        Assert.Contains("Ziel: " & Path.GetDirectoryName(v_datei) & "\sqlb_lager.bak", v_mail)
    End Sub

    <Fact>
    Sub Automatischer_Lauf_sichert_loescht_alte_Sicherungen_protokolliert_und_meldet_Fehler()
        mariadb_testdaten()
        Dim v_an As String = "lauf-" & Guid.NewGuid.ToString("N") & "@localhost"
        ' Row 1 backs up every database with timestamps and a 48-hour deletion age. Row 2 backs up
        ' one database, row 3 points at a folder that is never created, and row 4 is inactive.
        Dim v_datei As String = einstellungen_neu(mail_einstellungen(v_an) & "insert into backup (ID, active, server, Database, Backup_Folder, Backup_Filename_date_time, Backup_Filename_delete_after_hours) values " &
            "(1, 1, 'localhost', 'all', '{dir}/alle', 1, 48), (2, 1, 'localhost', 'sqlb_shop', '{dir}/einzeln', 0, NULL), (3, 1, 'localhost', 'sqlb_shop', '{dir}/fehlt', 0, NULL), (4, 0, 'localhost', 'sqlb_lager', '{dir}/einzeln', 0, NULL)")
        Dim v_dir As String = Path.GetDirectoryName(v_datei)
        Dim v_alle As String = Path.Combine(v_dir, "alle")
        Directory.CreateDirectory(v_alle)
        Directory.CreateDirectory(Path.Combine(v_dir, "einzeln"))
        ' Two backups are planted. The 2020 timestamp is older than 48 hours and must be deleted;
        ' the 2999 one lies in the future and must survive.
        File.WriteAllText(Path.Combine(v_alle, "localhost_sqlb_shop_20200101_0000.bak"), "alt")
        File.WriteAllText(Path.Combine(v_alle, "localhost_sqlb_shop_29991231_0000.bak"), "neu")

        ' 180 seconds are allowed because row 1 dumps every database on the server.
        Assert.Equal(0, ausfuehren("mono", exe, v_dir, 180))

        Dim v_dbs As New List(Of String)
        Ui(Sub() v_dbs = Class_h_db_sql_server.list_db("localhost", "", "", "", "").AsEnumerable.Select(Function(r) r("DATABASE_NAME").ToString).ToList)
        For Each v_name In v_dbs
            ' For each database there must be exactly one fresh timestamped file; the planted 2999
            ' file is excluded from the match.
            Dim v_bak() As String = Directory.GetFiles(v_alle).Where(Function(x) Regex.IsMatch(Path.GetFileName(x), "^localhost_" & v_name & "_\d{8}_\d{4}\.bak$") AndAlso Not x.Contains("2999")).ToArray
            Assert.Single(v_bak)
            ' The dump of a single database from the all-databases row still contains its CREATE
            ' DATABASE statement.
            Assert.Contains("CREATE DATABASE /*!32312 IF NOT EXISTS*/ `" & v_name & "`", File.ReadAllText(v_bak(0)))
        Next
        Assert.False(File.Exists(Path.Combine(v_alle, "localhost_sqlb_shop_20200101_0000.bak")))
        Assert.True(File.Exists(Path.Combine(v_alle, "localhost_sqlb_shop_29991231_0000.bak")))
        Assert.Contains("CREATE TABLE `sqlb_kunden`", File.ReadAllText(Path.Combine(v_dir, "einzeln", "sqlb_shop.bak")))
        ' The inactive row 4 must write nothing, even though its folder exists.
        Assert.False(File.Exists(Path.Combine(v_dir, "einzeln", "sqlb_lager.bak")))

        ' one entry per database, the row with the missing folder among them
        Assert.Equal(v_dbs.Count + 2, eventlog(v_dir).Length)

        Dim v_mail As String = mail_lesen(v_an)
        ' One failed row (the missing folder) is enough to turn the subject from OK into FEHLER.
        Assert.Contains("Subject: SQL Backup: FEHLER", v_mail)
        Assert.Contains("Fehler: Ungültiges Verzeichnis '" & v_dir & "/fehlt\' (Eintrag 2)", v_mail)
        ' The size line shows the data size under 1 MB with two decimals, then the log size and
        ' the recovery model.
        Assert.Matches("sqlb_shop \(0\.\d\d MB / Log: \d+\.\d\d MB / RecoveryModel: SIMPLE\)", v_mail)
        ' the sizes of sqlb_shop's tables once under each of its three rows
        Assert.Equal(3, Regex.Matches(v_mail, "sqlb_kunden  \d+kB \(Data \d+kB / Index 0kB\)").Count)
    End Sub

    <Fact>
    Sub Lauf_schreibt_Fehlerzeilen_fuer_fehlende_Angaben_Anmeldung_Server_Datenbank_und_Sicherung()
        mariadb_testdaten()
        ' Rows 1 to 7 each break one thing: no server, no folder, an SQL login without a user,
        ' wrong credentials, a host under .invalid that never resolves, an unknown database, and a
        ' target name that is an existing directory. Row 8 is valid.
        Dim v_datei As String = einstellungen_neu("insert into backup (ID, active, server, Database, WindowsAuthentication, SQL_User, SQL_pwd, Backup_Folder, Backup_Filename) values " &
            "(1, 1, NULL, 'sqlb_shop', 1, NULL, NULL, '{dir}', NULL), (2, 1, 'localhost', 'sqlb_shop', 1, NULL, NULL, NULL, NULL), " &
            "(3, 1, 'localhost', 'sqlb_shop', 0, NULL, NULL, '{dir}', NULL), (4, 1, 'localhost', 'sqlb_shop', 0, 'niemand', 'falsch', '{dir}', NULL), " &
            "(5, 1, 'nichtda.invalid', 'sqlb_shop', 1, NULL, NULL, '{dir}', NULL), (6, 1, 'localhost', 'sqlb_fehlt', 1, NULL, NULL, '{dir}', NULL), " &
            "(7, 1, 'localhost', 'sqlb_shop', 1, NULL, NULL, '{dir}', 'ordner.bak'), (8, 1, 'localhost', 'sqlb_shop', 1, NULL, NULL, '{dir}', NULL)")
        ' ordner.bak is created as a directory, so writing row 7's backup file to that name fails.
        Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(v_datei), "ordner.bak"))
        Dim v_msg As New Dictionary(Of Long, String)
        Ui(Sub()
               verbinden(v_datei)
               Dim x_sql_backup As New Class_sql_backup
               ' dt_backup_create loads dt_backup from the settings, and start_backup then runs
               ' in-process, so each row's result can be read from the table instead of from a
               ' mail.
               Assert.True(x_sql_backup.dt_backup_create())
               start_backup()
               For Each row As DataRow In dt_backup.Rows
                   ' Concatenating the Boolean error column gives "True" or "False", followed by
                   ' the message text.
                   v_msg(row("ID")) = row("error") & ": " & row("message").ToString
               Next
           End Sub)
        Assert.Equal("True: Kein Server definiert (Eintrag 1)", v_msg(1))
        Assert.Equal("True: Kein Verzeichnis definiert (Eintrag 2)", v_msg(2))
        Assert.Equal("True: Keine SQL-User definiert (Eintrag 3)", v_msg(3))
        Assert.StartsWith("True: Verbindung zu SQL-Server fehlgeschlagen: Access denied for user 'niemand'", v_msg(4))
        Assert.StartsWith("True: Verbindung zu SQL-Server fehlgeschlagen: ", v_msg(5))
        Assert.Equal("True: Verbindung zu SQL-Server fehlgeschlagen: Unknown database 'sqlb_fehlt')", v_msg(6))
        Assert.StartsWith("True: Backup fehlgeschlagen: ", v_msg(7))
        ' The valid row ends with error False and an empty message, and it writes sqlb_shop.bak
        ' into the folder.
        Assert.Equal("False: ", v_msg(8))
        Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(v_datei), "sqlb_shop.bak")))

        ' "all" entries after one whose server is unreachable, and two in a row, are all expanded
        v_datei = einstellungen_neu("insert into backup (ID, active, server, Database, Backup_Folder) values (1, 1, 'nichtda.invalid', 'all', '{dir}'), (2, 1, 'localhost', 'all', '{dir}/a'), (3, 1, 'localhost', 'all', '{dir}/b')")
        Ui(Sub()
               verbinden(v_datei)
               ' backup_all_fill expands the "all" rows. Each reachable one becomes one row per
               ' database, with a NULL ID and the same Backup_Folder, while the unreachable row 1
               ' keeps its ID and gets an error.
               Assert.True(New Class_sql_backup().dt_backup_create())
               backup_all_fill()
               Dim v_anzahl As Integer = Class_h_db_sql_server.list_db("localhost", "", "", "", "").Rows.Count
               Assert.StartsWith("True: Verbindung zu SQL-Server fehlgeschlagen: ", dt_backup.Select("ID = 1")(0)("error") & ": " & dt_backup.Select("ID = 1")(0)("message"))
               Assert.Equal(v_anzahl, dt_backup.Select("Backup_Folder LIKE '*/a' AND ID IS NULL").Length)
               Assert.Equal(v_anzahl, dt_backup.Select("Backup_Folder LIKE '*/b' AND ID IS NULL").Length)
               ' Example: with 5 databases, 1 + 2 × 5 = 11 rows. The original rows 2 and 3 are not
               ' among them.
               Assert.Equal(1 + 2 * v_anzahl, dt_backup.Rows.Count)
           End Sub)
    End Sub

    <Fact>
    Sub Einstellungsdatei_die_keine_Datenbank_ist_wird_abgewiesen()
        ' A plain text file is given the settings file's name. db_connect must return False and
        ' leave a non-empty error_description.
        Dim v_datei As String = Path.Combine(ordner_neu(), "sqlbackup.mdb")
        File.WriteAllText(v_datei, "keine Datenbank, nur Text")
        Ui(Sub()
               v_db_name = v_datei
               Class_h.error_description = ""
               Assert.False(h_db.db_connect(1, "", ""))
               Assert.NotEqual("", Class_h.error_description)
           End Sub)
    End Sub
End Class
