''' <summary>
''' Runs a SQL Server backup tool. Startup loads the program's Access settings database, applies
''' table updates, prepares the backup list and then hands control to the main form. A separate
''' backup path expands server-wide entries, backs up each database and reports the outcome. Startup
''' is a fixed chain: main calls start_01, start_02 checks and opens the .mdb, start_03 reads and
''' updates the settings, start_04 calls start on the backup class, and start_10 prepares the
''' table-size store and runs the form. Each failure branch jumps straight to start_10, so the form
''' still opens. The backup path is start_backup, which runs backup_all_fill, then backup_01 per
''' row, then create_eventlog; create_mail builds its HTML report from the same dt_backup rows,
''' while dt_database_tables collects per-table sizes for that report.
''' </summary>
Module allgemein

    ' DB
    Public dt_backup As DataTable
    Public dt_backup_einstellungen As DataTable
    Public dt_einstellungen As DataTable
    Public dt_log As DataTable
    ''' <summary>
    ''' Filled with one row per user table by backup_01 and read by create_mail; its columns are
    ''' only added in start_10, so start_10 must have run before backup_01 adds rows to it.
    ''' </summary>
    Public dt_database_tables As New DataTable

    ''' <summary>
    ''' The main form is created when the module loads; start_10 runs it, and the other procedures
    ''' write status and error text straight into its controls.
    ''' </summary>
    Public f As New Form1
    Public f_einstellungen As New einstellungen
    Public f_einstellungen_backup As New Einstellungen_backup
    Public f_einstellungen_backup_db As New Einstellungen_backup_db
    Public vcounter As Integer = 0
    Public vcounter_beenden As Integer = 0

    ''' <summary>
    ''' Seconds allowed for the backup command in backup_01; start_03 replaces this initial 1200
    ''' with the Connection_Timeout setting, passing 1200 as its default.
    ''' </summary>
    Private vCommandTimeout As Integer = 1200
    Public vbackup_start_time_akt As Integer = 0
    Public vbackup_abbruch_tick As Integer = 0

    Public vversion As String
    Public voffset_schatten As Integer
    Public vcaption As String
    Public vlog_eventlog As Boolean
    Public vlog_file As Boolean
    Public vlog_table As Boolean
    Public vlog_file_name As String

    ' Datenbank
    Public v_db_server As String
    Public v_db_name As String
    Public v_db_typ As Integer
    Public v_db As New OleDb.OleDbConnection
    Public v_db_user As String = ""
    Public v_db_pwd As String = ""
    ''' <summary>
    ''' Set to True by start_03 when the settings table cannot be read or the backup table cannot be
    ''' prepared.
    ''' </summary>
    Public v_db_zugriff_fehler As Boolean = False

    ''' <summary>
    ''' Entry point; the real startup work begins in start_02, reached through start_01.
    ''' </summary>
    Sub main()

        start_01()
    End Sub

    Sub start_01()

        start_02()

    End Sub

    Sub start_02()

        ' The version string is shown on the form here and repeated in the footer of the report
        ' mail built by create_mail.
        vversion = "0.23"

        ' From here on any runtime error in this procedure is skipped and execution continues with
        ' the next statement, so the checks below rely on returned values rather than on
        ' exceptions.
        On Error Resume Next

        f.Text = "SQL Backup"

        f.Label_version.Text = vversion

        ' Fehlerbehandlung initialisieren !
        Err.Number = 0

        ' Datenbank-Name
        v_db_name = ""

        ' Datenbank-Zugriff initialisieren
        v_db_typ = 1    ' = Access

        ' Visual Styles aktivieren / muss vor der ersten "echten" Form erfolgen !
        Application.EnableVisualStyles()

        ' Each start step creates its own Class_sql_backup instance; this one shows the status
        ' text and, on the failure branches, calls start before the form runs.
        Dim x_sql_backup As New Class_sql_backup

        x_sql_backup.status_show("Einstellungen laden ...", False)

        ' Datenbank-Namen zusammenstellen
        v_db_name = Class_h.programm_verzeichnis & Class_h.programm_datei & ".mdb"

        ' Datenbank-Namen pruefen 
        If Not class_h_file.exists(v_db_name) Then
            ' und versuchen ob noch die alte access-.mdb existiert
            v_db_name = Class_h.programm_verzeichnis & "backup.mdb"
            ' Only when neither the program-named file nor backup.mdb exists is the database given
            ' up; the status text and event log then name the program-named file, not backup.mdb.
            If Not class_h_file.exists(v_db_name) Then
                f.Cursor = Cursors.Default
                ' Datenbankname existiert nicht !
                f.Status_fehler.Text = "Die Datei '" & Class_h.programm_verzeichnis & Class_h.programm_datei & ".mdb' wurde nicht gefunden."
                ' An empty v_db_name marks that no settings database is in use; the failure
                ' branches in start_02 and the settings-read failures in start_03 clear it before
                ' going on to start_10.
                v_db_name = ""
                h.write_eventlog("Die Datei '" & Class_h.programm_verzeichnis & Class_h.programm_datei & ".mdb' wurde nicht gefunden.", True)
                ' Even without a database the backup class is started and the form opened, so the
                ' user sees the error text in Status_fehler instead of the program simply ending.
                x_sql_backup.start()
                Application.DoEvents()
                start_10()
                ' Exit Sub is needed because start_10 returns only after the form closes; without
                ' it control would fall through to the connection attempt below.
                Exit Sub
            End If
        End If


        ' Datenbankverbindung lo ggen
        If Not h_db.db_connect(v_db_typ, "", "") Then
            ' db_connect gets the database type set above; when it reports failure the error
            ' description from Class_h is shown and startup continues without a database.
            f.Cursor = Cursors.Default
            ' Datenbank kann nicht oeffnen!
            f.Status_fehler.Text = "Auf die Datenbank '" & v_db_name & "' kann nicht zugegriffen werden (" & Class_h.error_description & ")."
            Application.DoEvents()
            v_db_name = ""
            x_sql_backup.start()
            start_10()
        Else

            ' The error number is cleared before the next step, so start_03 begins without a
            ' leftover error from the statements skipped above.
            Err.Number = 0
            start_03()

        End If

    End Sub

    ''' <summary>
    ''' Reads the settings, runs the table updates keyed by the stored version, reads the settings
    ''' again and prepares the backup table; any failure shows a message and skips straight to
    ''' start_10.
    ''' </summary>
    Sub start_03()

        Dim x_sql_backup As New Class_sql_backup

        ' Einstellungen oeffnen
        Try
            ' Every settings row is loaded, but only row 0 is used below, for the version and the
            ' command timeout.
            dt_einstellungen = Class_h_db.db_to_dt("select * from einstellungen", False, "")
        Catch ex As Exception
            ' Err.Description holds the message of the caught exception here, the same one as ex.
            v_db_zugriff_fehler = True
            f.Status_fehler.Text = "Auf die Tabelle 'einstellungen' kann nicht zugegriffen werden (" & Err.Description & ")."
            Application.DoEvents()
            v_db_name = ""
            x_sql_backup.start()
            start_10()
            Exit Sub
        End Try

        ' DB-Updates durchfuehren
        Update.update_tables(dt_einstellungen.Rows(0)("version"))

        ' Einstellungen nochmals oeffnen (wurden evt. geaendert)
        Try
            ' The table is loaded a second time into the same variable, so the timeout and all
            ' later reads see the rows as they are after the update step, not the copy read before
            ' it.
            dt_einstellungen = Class_h_db.db_to_dt("select * from einstellungen", False, "")
        Catch ex As Exception
            v_db_zugriff_fehler = True
            f.Status_fehler.Text = "Auf die Tabelle 'einstellungen' kann nicht zugegriffen werden (" & Err.Description & ")."
            Application.DoEvents()
            v_db_name = ""
            x_sql_backup.start()
            start_10()
            Exit Sub
        End Try

        ' Row 0 of the freshly read settings supplies the timeout; 1200 is passed as the default,
        ' matching the field's initial value.
        vCommandTimeout = h_db.nz(dt_einstellungen, 0, "Connection_Timeout", 1200)

        ' Tabelle mit BackupEinstellungen erstellen
        If Not x_sql_backup.dt_backup_create() Then

            ' A False result from dt_backup_create counts as a database access failure; unlike the
            ' branches above, v_db_name is kept.
            v_db_zugriff_fehler = True

            Application.DoEvents()
            x_sql_backup.start()
            start_10()
            Exit Sub

        Else

            ' start_04 is reached only when the settings were read twice and the backup table was
            ' created.
            start_04()

        End If

    End Sub

    ''' <summary>
    ''' Last step of a successful startup: the backup class is started, then start_10 opens the
    ''' form.
    ''' </summary>
    Sub start_04()

        ' Countdown bis zum automatischen Backup
        Dim x_sql_backup As New Class_sql_backup
        x_sql_backup.start()

        start_10()

    End Sub

    ''' <summary>
    ''' Shared final step of every startup path: tooltips, the schema of dt_database_tables, then
    ''' Application.Run, which blocks until the main form closes.
    ''' </summary>
    Sub start_10()

        ' ToolTips einrichten
        Dim tt As New ToolTip
        ' A single ToolTip object serves all three controls.
        tt.SetToolTip(f.Label_version, "Version")
        tt.SetToolTip(f.einstellungen_btn, "Einstellungen")
        tt.SetToolTip(f.Button1, "Abbrechen")

        ' Tabelleinfos ermitteln
        dt_database_tables.TableName = "Databases_size"

        ' add a column (server) using DataColumn (and define its type):
        Dim column As DataColumn

        ' Columns are added one at a time. ID numbers the rows, Server and Datenbank are the keys
        ' that backup_01 and create_mail filter on, and the three Double columns hold the
        ' per-table sizes the report prints.
        column = New DataColumn
        column.ColumnName = "ID"
        column.DataType = System.Type.GetType("System.Int32")
        ' AutoIncrement lets backup_01 add rows without setting ID itself.
        column.AutoIncrement = True
        dt_database_tables.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "Server"
        column.DataType = System.Type.GetType("System.String")
        dt_database_tables.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "Datenbank"
        column.DataType = System.Type.GetType("System.String")
        dt_database_tables.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "Tabelle"
        column.DataType = System.Type.GetType("System.String")
        dt_database_tables.Columns.Add(column)

        column = New DataColumn
        ' Size is the sum of Data_size and Index_size when backup_01 can compute it; the report
        ' sorts on it to pick the largest tables.
        column.ColumnName = "Size"
        column.DataType = System.Type.GetType("System.Double")
        dt_database_tables.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "Data_size"
        column.DataType = System.Type.GetType("System.Double")
        dt_database_tables.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "Index_size"
        column.DataType = System.Type.GetType("System.Double")
        dt_database_tables.Columns.Add(column)


        ' Programm starten
        Application.Run(f)

    End Sub

    ''' <summary>
    ''' Runs one backup pass: expands ALL entries into one row per database, backs up each concrete
    ''' row, then writes one event log entry per row.
    ''' </summary>
    Sub start_backup()

        Dim r As Integer

        ' dt_backup fuellen
        backup_all_fill()

        ' Backup starten
        For r = 0 To dt_backup.Rows.Count - 1
            ' Rows whose Database is ALL, or empty since the default passed is ALL, are not backed
            ' up themselves; only rows naming a real database reach backup_01.
            If LCase(h_db.nz(dt_backup, r, "Database", "ALL")) <> "all" Then
                backup_01(r)

            End If
        Next

        ' Eventlog schreiben
        create_eventlog()

    End Sub

    ''' <summary>
    ''' Replaces each ALL row it can expand with one row per database on that server, copying the
    ''' template's connection, folder and file settings; a template whose connection or database
    ''' listing fails stays in the table with its error set.
    ''' </summary>
    Sub backup_all_fill()

        Dim vserver As String = ""
        Dim vinstance As String = ""
        Dim vport As String = ""
        Dim vSQL_User As String = ""
        Dim vWindowsAuthentication As Boolean = True
        Dim vSQL_pwd As String = ""
        Dim vbackupdir As String = ""

        ' Any error not handled inside the loop ends the whole expansion silently at the outer
        ' Catch.
        Try

            f.Status.Text = "Datenbanken ermitteln ..."
            Application.DoEvents()

            ' Backup-Einstellungen durchlaufen und Datenbanken ermitteln
            For r As Integer = 0 To dt_backup.Rows.Count - 1

                ' The locals are reset on each pass, so values from the previous template never
                ' carry over into this one.
                vserver = ""
                vinstance = ""
                vport = ""
                vSQL_User = ""
                vWindowsAuthentication = True
                vSQL_pwd = ""
                vbackupdir = ""

                ' Only templates are handled here; concrete rows, including those appended below,
                ' carry a real name in Database and are left untouched.
                If LCase(h_db.nz(dt_backup, r, "Database", "ALL")) = "all" Then


                    ' Pruefen, ob Pflichtfelder ausgefuellt sind
                    ' Server, Verzeichnis, (SQL-User)
                    If IsDBNull(dt_backup.Rows(r).Item("server")) Then
                        ' es wurde kein Server angegeben.
                        dt_backup.Rows(r)("name") = "unbekannt"
                        ' Validation marks the row but does not leave it; the connection and
                        ' listing below still run for this template.
                        dt_backup.Rows(r)("error") = True
                        dt_backup.Rows(r)("message") = "Kein Server definiert (Eintrag " & r + 1 & ")"
                        dt_backup.AcceptChanges()
                    Else
                        vserver = dt_backup.Rows(r).Item("server")
                    End If


                    If Not IsDBNull(dt_backup.Rows(r).Item("Port")) Then
                        vport = dt_backup.Rows(r).Item("Port")
                    End If

                    ' Instance 
                    If Not IsDBNull(dt_backup.Rows(r).Item("Instance")) Then
                        vinstance = dt_backup.Rows(r).Item("Instance")
                    End If


                    ' A NULL WindowsAuthentication counts as True, so a SQL user is only required
                    ' when the flag is explicitly False.
                    If IsDBNull(dt_backup.Rows(r).Item("WindowsAuthentication")) Then
                        ' WindowsAuthentication auf True, falls kein Wert gesetzt 
                        vWindowsAuthentication = True
                    Else
                        vWindowsAuthentication = dt_backup.Rows(r).Item("WindowsAuthentication")
                    End If

                    ' Check SQL-User (nur bei WindowsAuthentication falsch)
                    If Not vWindowsAuthentication Then

                        ' User-Name
                        If IsDBNull(dt_backup.Rows(r).Item("SQL_User")) Then
                            ' es wurde kein SQL-User angegeben.
                            dt_backup.Rows(r)("error") = True
                            dt_backup.Rows(r)("message") = "Keine SQL-User definiert (Eintrag " & r + 1 & ")"
                            dt_backup.AcceptChanges()
                        Else
                            vSQL_User = dt_backup.Rows(r).Item("SQL_User")
                        End If

                        ' Passwort
                        If Not IsDBNull(dt_backup.Rows(r).Item("SQL_pwd")) Then
                            vSQL_pwd = dt_backup.Rows(r).Item("SQL_pwd")
                        End If

                    End If

                    ' Verzeichnis
                    If IsDBNull(dt_backup.Rows(r).Item("Backup_Folder")) Then
                        ' es wurde kein Ziel-Verzeichnis angegeben.
                        dt_backup.Rows(r)("error") = True
                        dt_backup.Rows(r)("message") = "Kein Verzeichnis definiert (Eintrag " & r + 1 & ")"
                        dt_backup.AcceptChanges()
                    Else
                        ' Backup Verzeichnis ermitteln 
                        vbackupdir = dt_backup.Rows(r).Item("Backup_Folder")

                        ' Pruefen ob der letzte Backslash noch angeben wurde
                        If Right(vbackupdir, 1) <> "\" Then vbackupdir = vbackupdir & "\"

                        ' The folder path ends with a backslash before the existence check, so
                        ' C:\Backup and C:\Backup\ are treated alike.
                        If Not h.h_existiert_ordner(vbackupdir) Then
                            '  Backup-Verzeichnis existiert nicht.
                            dt_backup.Rows(r)("error") = True
                            dt_backup.Rows(r)("message") = "Ungültiges Verzeichnis '" & vbackupdir & "' (Eintrag " & r + 1 & ")"
                            dt_backup.AcceptChanges()

                        End If

                    End If

                    ' The connection string gets an empty database name, since the template only
                    ' needs the server in order to list its databases.
                    Dim vconstr As String = Class_h_db.ConnectionString(2, vserver, vinstance, "", vSQL_User, vSQL_pwd)

                    Dim cn As New OleDb.OleDbConnection

                    cn.ConnectionString = vconstr

                    Try
                        ' A failed open fills name with server or server\instance, so the error
                        ' can be attributed, then moves on to the next template.
                        cn.Open()
                    Catch ex As Exception
                        '  SQL-Server nicht verbunden.
                        If vinstance <> "" Then
                            dt_backup.Rows(r)("name") = vserver & "\" & vinstance
                        Else
                            dt_backup.Rows(r)("name") = vserver
                        End If
                        dt_backup.Rows(r)("error") = True
                        dt_backup.Rows(r)("message") = "Verbindung zu SQL-Server fehlgeschlagen: " & Err.Description & ")"
                        dt_backup.AcceptChanges()
                        cn.Close()
                        ' The other entries are still expanded.
                        Continue For

                    End Try

                    Dim cmd As OleDb.OleDbCommand
                    Dim ds As OleDb.OleDbDataReader

                    ' zuerst die Datenbanken ermitteln
                    Try
                        cmd = New OleDb.OleDbCommand
                        cmd.Connection = cn
                        cmd.CommandType = CommandType.StoredProcedure
                        ' sp_databases returns one row per database, with its name in the first
                        ' column.
                        cmd.CommandText = "sp_databases"

                        ds = cmd.ExecuteReader()

                        Try
                            Do While ds.Read

                                ' The name is lowercased only for the tempdb test; the new row
                                ' stores the original spelling from ds(0).
                                Dim vdb As String = LCase(ds(0).ToString)

                                ' tempdb never gets a row, so it is never backed up.
                                If vdb <> "tempdb" Then

                                    ' und in dt-backup eintragen
                                    Dim newRowBackup As DataRow = dt_backup.NewRow()

                                    ' Each new row copies the template's connection and folder
                                    ' settings, so backup_01 can treat it like an entry made by
                                    ' hand.
                                    newRowBackup("typ") = "SQL"


                                    If Not IsDBNull(dt_backup.Rows(r).Item("server")) Then newRowBackup("server") = dt_backup.Rows(r).Item("server")
                                    If Not IsDBNull(dt_backup.Rows(r).Item("instance")) Then newRowBackup("instance") = dt_backup.Rows(r).Item("instance")
                                    ' hier wich SQL-Database besichern
                                    newRowBackup("database") = ds(0).ToString


                                    ' WindowsAuthentication, Backup_Filename_date_time,
                                    ' Backup_Database and Backup_Logfiles are copied even when
                                    ' NULL; the other optional fields are copied only when set.
                                    newRowBackup("WindowsAuthentication") = dt_backup.Rows(r).Item("WindowsAuthentication")

                                    If Not IsDBNull(dt_backup.Rows(r).Item("SQL_user")) Then newRowBackup("SQL_user") = dt_backup.Rows(r).Item("SQL_user")
                                    If Not IsDBNull(dt_backup.Rows(r).Item("SQL_pwd")) Then newRowBackup("SQL_pwd") = dt_backup.Rows(r).Item("SQL_pwd")


                                    If Not IsDBNull(dt_backup.Rows(r).Item("Backup_Folder")) Then newRowBackup("Backup_Folder") = dt_backup.Rows(r).Item("Backup_Folder")


                                    ' Dateinamen ermitteln
                                    ' Backup_Filename_Prefix
                                    newRowBackup("Backup_Filename") = vserver & "_"
                                    ' The file name is server_instance_database.bak, or
                                    ' server_database.bak without an instance. For server srv1,
                                    ' instance inst and database Sales it is srv1_inst_Sales.bak,
                                    ' which backup_01 later strips of .bak and may extend with a
                                    ' time stamp.
                                    If vinstance <> "" Then newRowBackup("Backup_Filename") = newRowBackup("Backup_Filename") & vinstance & "_"
                                    newRowBackup("Backup_Filename") = newRowBackup("Backup_Filename") & ds(0).ToString & ".bak"

                                    ' Backup_Filename_date_time
                                    newRowBackup("Backup_Filename_date_time") = dt_backup.Rows(r).Item("Backup_Filename_date_time")

                                    ' Backup_Filename_delete_after_hours
                                    If Not IsDBNull(dt_backup.Rows(r).Item("Backup_Filename_delete_after_hours")) Then _
                                    newRowBackup("Backup_Filename_delete_after_hours") = dt_backup.Rows(r).Item("Backup_Filename_delete_after_hours")

                                    ' Backup_Datenbank
                                    newRowBackup("Backup_Database") = dt_backup.Rows(r).Item("Backup_Database")


                                    ' Backup Logfiles
                                    newRowBackup("Backup_Logfiles") = dt_backup.Rows(r).Item("Backup_Logfiles")


                                    ' 20221201
                                    ' for 1433-port
                                    If Not IsDBNull(dt_backup.Rows(r).Item("Port")) Then newRowBackup("Port") = dt_backup.Rows(r).Item("Port")

                                    ' New rows are appended after every original row and carry a
                                    ' real database name, so the ALL test skips them.
                                    dt_backup.Rows.Add(newRowBackup)
                                End If

                            Loop


                        Catch ex As Exception
                            '  Auf die Datenbank 'Master' kann nicht zugegriffen werden 
                            dt_backup.Rows(r)("error") = True
                            ' Reading the list failed after the connection opened; the template
                            ' stays and only its connection is closed.
                            dt_backup.Rows(r)("message") = "Ermitteln der Datenbanken fehlgeschlagen : " & Err.Description & ")"
                            dt_backup.AcceptChanges()
                            cn.Close()
                            ' The template stays with its error, so the event log and the mail
                            ' report it.
                            Continue For

                        End Try


                        ' The ALL row is only a template. Once its databases have been added it is
                        ' deleted, and AcceptChanges makes the removal final so the row no longer
                        ' appears in dt_backup. The next row moves up to index r and is looked at
                        ' next.
                        dt_backup.Rows(r).Delete()
                        dt_backup.AcceptChanges()
                        r -= 1

                    Catch ex As Exception
                        ' SQL-Server nicht verbunden.
                        dt_backup.Rows(r)("error") = True
                        dt_backup.Rows(r)("message") = "Verbindung zu SQL-Server fehlgeschlagen: " & Err.Description & ")"
                        dt_backup.AcceptChanges()
                        cn.Close()
                    End Try

                    Try
                        ' Close runs again for every template; closing an already closed
                        ' OleDbConnection does nothing, and any error here is ignored.
                        cn.Close()
                    Catch ex As Exception
                    End Try

                End If
            Next


        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Backs up the single dt_backup row xrow. It validates the fields, builds the target file
    ''' name, connects, records server facts, runs BACKUP DATABASE, gathers table sizes once per
    ''' database, deletes aged backups and stores the duration. Every early exit sets error and
    ''' message on the row and shows the message.
    ''' </summary>
    Sub backup_01(ByVal xrow As Integer)

        ' Backup-Server und Datenbank anzeigen (aktueller Backup-Server)

        f.Status.Text = "Backup ..."


        Application.DoEvents()

        Dim vfilename As String
        Dim vserver As String = ""
        ' 1433 is the port assumed when none is set; the port is used only for the status text
        ' below.
        Dim vport As String = "1433"
        Dim vinstance As String = ""
        Dim vdatabase As String = ""
        Dim vSQL_User As String = ""
        Dim vWindowsAuthentication As Boolean = True
        Dim vSQL_pwd As String = ""
        Dim vbackupdir As String = ""

        Dim vfiledate_and_time As String = ""
        Dim vmsg As String = ""

        Dim x_sql_backup As New Class_sql_backup

        ' Check server
        If IsDBNull(dt_backup.Rows(xrow).Item("server")) Then
            ' es wurde kein Server angegeben.
            dt_backup.Rows(xrow)("name") = "unbekannt"
            dt_backup.Rows(xrow)("error") = True
            vmsg = "Kein Server definiert (Eintrag " & xrow + 1 & ")"
            dt_backup.Rows(xrow)("message") = vmsg
            x_sql_backup.status_fehler_show(vmsg, True)
            dt_backup.AcceptChanges()
            Exit Sub
        End If

        vserver = dt_backup.Rows(xrow).Item("server")

        If Not IsDBNull(dt_backup.Rows(xrow).Item("Port")) Then
            vport = dt_backup.Rows(xrow).Item("Port")
        End If

        ' Instance 
        If Not IsDBNull(dt_backup.Rows(xrow).Item("Instance")) Then
            vinstance = dt_backup.Rows(xrow).Item("Instance")
        End If

        ' name is set before the database check, so even rows rejected below show which server
        ' they belong to; failures while setting it are ignored.
        Try
            If vinstance = "" Then
                dt_backup.Rows(xrow)("name") = vserver
            Else
                dt_backup.Rows(xrow)("name") = vserver & "\" & vinstance
            End If
        Catch ex As Exception
        End Try

        ' Check Database
        If IsDBNull(dt_backup.Rows(xrow).Item("Database")) Then
            ' es wurde keine Datenbank angegeben.
            dt_backup.Rows(xrow)("error") = True
            vmsg = "Keine Datenbank definiert (Eintrag " & xrow + 1 & ")"
            dt_backup.Rows(xrow)("message") = vmsg
            x_sql_backup.status_fehler_show(vmsg, True)
            dt_backup.AcceptChanges()
            Exit Sub
        End If
        vdatabase = dt_backup.Rows(xrow).Item("Database")

        If IsDBNull(dt_backup.Rows(xrow).Item("WindowsAuthentication")) Then
            ' WindowsAuthentication auf True, falls kein Wert gesetzt 
            vWindowsAuthentication = True
        Else
            vWindowsAuthentication = dt_backup.Rows(xrow).Item("WindowsAuthentication")
        End If

        ' Check SQL-User (nur bei WindowsAuthentication falsch)
        If Not vWindowsAuthentication Then

            ' User-Name
            If IsDBNull(dt_backup.Rows(xrow).Item("SQL_User")) Then
                ' es wurde kein SQL-User angegeben.
                dt_backup.Rows(xrow)("error") = True
                vmsg = "Keine SQL-User definiert (Eintrag " & xrow + 1 & ")"
                dt_backup.Rows(xrow)("message") = "Keine SQL-User definiert (Eintrag " & xrow + 1 & ")"
                x_sql_backup.status_fehler_show(vmsg, True)
                dt_backup.AcceptChanges()
                Exit Sub
            Else
                vSQL_User = dt_backup.Rows(xrow).Item("SQL_User")
            End If

            ' Passwort
            If Not IsDBNull(dt_backup.Rows(xrow).Item("SQL_pwd")) Then
                vSQL_pwd = dt_backup.Rows(xrow).Item("SQL_pwd")
            End If

        End If

        ' Verzeichnis
        If IsDBNull(dt_backup.Rows(xrow).Item("Backup_Folder")) Then
            ' es wurde kein Ziel-Verzeichnis angegeben.
            dt_backup.Rows(xrow)("error") = True
            vmsg = "Kein Verzeichnis definiert (Eintrag " & xrow + 1 & ")"
            dt_backup.Rows(xrow)("message") = vmsg
            x_sql_backup.status_fehler_show(vmsg, True)
            dt_backup.AcceptChanges()
            Exit Sub
        Else
            ' Backup Verzeichnis ermitteln 
            vbackupdir = dt_backup.Rows(xrow).Item("Backup_Folder")

            ' Pruefen ob der letzte Backslash noch angeben wurde
            If Right(vbackupdir, 1) <> "\" Then vbackupdir = vbackupdir & "\"

            If Not h.h_existiert_ordner(vbackupdir) Then
                '  Backup-Verzeichnis exsistiert nicht.
                dt_backup.Rows(xrow)("error") = True
                vmsg = "Ungültiges Verzeichnis '" & vbackupdir & "' (Eintrag " & xrow + 1 & ")"
                dt_backup.Rows(xrow)("message") = vmsg
                x_sql_backup.status_fehler_show(vmsg, True)
                dt_backup.AcceptChanges()
                Exit Sub
            End If

        End If

        ' Pruefen, ob Backupname angegeben wurde
        If IsDBNull(dt_backup.Rows(xrow).Item("Backup_Filename")) Then
            ' Without Backup_Filename the database name becomes the base name; with one, every
            ' .bak in it is removed, so the extension can be added after an optional time stamp.
            vfilename = dt_backup.Rows(xrow).Item("Database")
        Else
            ' Backup Dateiname ermitteln 
            vfilename = dt_backup.Rows(xrow).Item("Backup_Filename")
            vfilename = Replace(vfilename, ".bak", "")
        End If


        ' With the time stamp the base srv1_Sales becomes srv1_Sales_yyyyMMdd_HHmm.bak, a new file
        ' per minute; without it every run targets srv1_Sales.bak.
        If dt_backup.Rows(xrow).Item("Backup_Filename_date_time") = True Then
            Dim vdate_and_time As Date = Now()
            vfiledate_and_time = vfilename & "_" & Format(vdate_and_time, "yyyyMMdd_HHmm") & ".bak"
        Else
            vfiledate_and_time = vfilename & ".bak"
        End If


        ' vbackupdir already ends with a backslash, so folder and file name join directly.
        Dim vbackupfilename As String = vbackupdir & vfiledate_and_time

        ' row(Datei) = vbackupfilename
        dt_backup.Rows(xrow)("datei") = vbackupfilename

        ' row(Gestartet) = 'dd.MM.yyyy HH:mm
        dt_backup.Rows(xrow)("Gestartet") = Format(Date.Now, "dd.MM.yyyy HH:mm")

        If vinstance = "" Then
            dt_backup.Rows(xrow)("name") = vserver
        Else
            dt_backup.Rows(xrow)("name") = vserver & "\" & vinstance
        End If
        ' AcceptChanges after each update keeps dt_backup free of pending row states; here it
        ' commits file, start time and name before the connection attempt.
        dt_backup.AcceptChanges()

        ' The status shows server and database, and the port only when it differs from 1433.
        f.Status.Text = "Backup " & vserver & " / " & vdatabase
        If vport <> "1433" Then
            f.Status.Text = f.Status.Text & " (Port " & vport & ") ..."
        Else
            f.Status.Text = f.Status.Text & " ..."
        End If
        Application.DoEvents()

        ' Startzeit 
        Dim vstartzeit As Date = Date.Now

        ' Mit der Datenbank verbinden
        Dim vconstr As String = Class_h_db.ConnectionString(2, vserver, vinstance, vdatabase, vSQL_User, vSQL_pwd)
        ' Unlike the one in backup_all_fill, this connection names the database, and it stays open
        ' for sp_helpdb and the backup command.
        Dim cn As New OleDb.OleDbConnection

        cn.ConnectionString = vconstr

        Try
            ' ServerVersion is stored in version; create_mail combines it with the product name
            ' for the server header.
            cn.Open()
            ' version in tabelle merken 20220621
            dt_backup.Rows(xrow)("version") = cn.ServerVersion
            dt_backup.AcceptChanges()
        Catch ex As Exception
            '  SQL-Server nicht verbunden.
            dt_backup.Rows(xrow)("error") = True
            vmsg = "Verbindung zu SQL-Server fehlgeschlagen: " & Err.Description & ")"
            dt_backup.Rows(xrow)("message") = vmsg
            x_sql_backup.status_fehler_show(vmsg, True)
            dt_backup.AcceptChanges()
            cn.Close()
            Exit Sub
        End Try

        ' Programuct info kopieren
        Try
            ' Product name, log size and recovery model come from Class_h_db_sql_server; each is
            ' optional, so a failure just leaves the field unchanged and the backup goes on.
            dt_backup.Rows(xrow)("Productname") = Class_h_db_sql_server.server_productname(vserver, vinstance, vSQL_User, vSQL_pwd)
        Catch ex As Exception

        End Try

        ' logfile size
        Try
            dt_backup.Rows(xrow)("Log_size") = Class_h_db_sql_server.log_size(vserver, vinstance, vdatabase, vSQL_User, vSQL_pwd)
        Catch ex As Exception

        End Try

        Try
            dt_backup.Rows(xrow)("RecoveryModel") = Class_h_db_sql_server.RecoveryModel(vserver, vinstance, vdatabase, vSQL_User, vSQL_pwd)
        Catch ex As Exception

        End Try


        Dim cmd As OleDb.OleDbCommand
        Dim ds As OleDb.OleDbDataReader

        ' Groesse anhand sp_helpdb
        Try
            cmd = New OleDb.OleDbCommand
            cmd.Connection = cn
            cmd.CommandType = CommandType.StoredProcedure
            ' sp_helpdb returns one row per database: column 0 is the name and column 1 the size
            ' text, stored as it comes. The name match is exact, so only this database's row is
            ' taken.
            cmd.CommandText = "sp_helpdb"
            ds = cmd.ExecuteReader()
            Do While ds.Read
                If ds(0).ToString = vdatabase Then
                    dt_backup.Rows(xrow)("size") = ds(1)
                    dt_backup.AcceptChanges()
                End If
            Loop

        Catch ex As Exception
        End Try


        ' Size, log and recovery facts above are informative only; this command is the step whose
        ' failure marks the row as failed.
        Try
            cmd = New OleDb.OleDbCommand
            cmd.Connection = cn
            ' Closing brackets in the name and single quotes in the path are doubled, so a
            ' database Sales]1 is written as [Sales]]1]. WITH INIT overwrites any backup sets
            ' already in the target file.
            cmd.CommandText = "backup database [" & Replace(vdatabase, "]", "]]") & "] to DISK = N'" & Replace(vbackupfilename, "'", "''") & "' WITH INIT "
            ' The timeout comes from the settings; for an OleDbCommand a value of 0 would mean no
            ' limit.
            cmd.CommandTimeout = vCommandTimeout
            ' ExecuteScalar only runs the statement; its result is ignored.
            cmd.ExecuteScalar()

        Catch ex As Exception
            '  Backup fehlgeschlagen.
            dt_backup.Rows(xrow)("error") = True
            vmsg = "Backup fehlgeschlagen: " & Err.Description & ")"
            x_sql_backup.status_fehler_show(vmsg, True)
            dt_backup.Rows(xrow)("message") = vmsg
            dt_backup.AcceptChanges()
            cn.Close()
            Exit Sub
        End Try

        ' Tabelleinfos ermitteln, aber nur einmal nach dt_database_tables kopieren
        Dim dtx As New DataTable
        Try

            ' Table sizes are fetched only when dt_database_tables has no row yet for this server
            ' and database; otherwise dtx stays the empty table and the loop adds nothing.
            If dt_database_tables.Select("Server = '" & Replace(vserver, "'", "''") & "' AND Datenbank = '" & Replace(vdatabase, "'", "''") & "'").Length = 0 Then
                dtx = Class_h_db_sql_server.list_tables_with_size(vserver, vinstance, vdatabase, vSQL_User, vSQL_pwd)
            End If

            For rx As Integer = 0 To dtx.Rows.Count - 1
                ' Only user tables are kept: rows whose TABLE_TYPE is not TABLE or whose owner is
                ' sys are skipped.
                If dtx.Rows(rx).Item("TABLE_TYPE") = "TABLE" AndAlso dtx.Rows(rx).Item("TABLE_OWNER") <> "sys" Then

                    ' und in dt-backup eintragen
                    Dim newRowTab As DataRow = dt_database_tables.NewRow()
                    newRowTab("server") = dtx.Rows(rx).Item("server")
                    newRowTab("Datenbank") = dtx.Rows(rx).Item("Datenbank")
                    newRowTab("Tabelle") = dtx.Rows(rx).Item("TABLE_NAME")

                    newRowTab("Data_size") = dtx.Rows(rx).Item("Data")
                    newRowTab("Index_size") = dtx.Rows(rx).Item("index_size")

                    Try
                        ' If the sum cannot be computed, Size stays empty but the row is still
                        ' added with its two parts.
                        newRowTab("Size") = (dtx.Rows(rx).Item("index_size") + (dtx.Rows(rx).Item("Data")))
                    Catch ex As Exception

                    End Try

                    dt_database_tables.Rows.Add(newRowTab)

                End If
            Next
        Catch ex As Exception
        End Try

        ' Backup-Files kontrollieren, Backup-Dateien aelter als Backup_Filename_delete_after_hours aber ohne Datum im Namen loeschen 
        Try

            ' Cleanup runs only when delete_after_hours is set. With 48 the cutoff is now minus 48
            ' hours, formatted as yyyyMMdd_HHmm like the stamps in the file names.
            If Not IsDBNull(dt_backup.Rows(xrow).Item("Backup_Filename_delete_after_hours")) Then

                Dim vdate_and_time As Date = (DateAdd(DateInterval.Hour, (dt_backup.Rows(xrow).Item("Backup_Filename_delete_after_hours") * (-1)), Now))

                Dim vfilesystem = CreateObject("Scripting.FileSystemObject")
                Dim vfolder = vfilesystem.GetFolder(vbackupdir)
                Dim vfolderfile

                ' YYYYMMDD_HHmm
                ' 12345678901234
                Dim vfiledate As String = Format(vdate_and_time, "yyyyMMdd_HHmm")

                For Each vfolderfile In vfolder.Files

                    ' A file qualifies when its name begins with the base name; the 13 characters
                    ' after the following underscore are read as its time stamp.
                    If Left(vfolderfile.name, Len(vfilename)) = vfilename Then

                        ' Fixed-width yyyyMMdd_HHmm strings compare in time order, so older stamps
                        ' sort lower and are deleted. An undated srv1_Sales.bak yields bak here,
                        ' which sorts after any digit, so it is kept.
                        If Mid(vfolderfile.name, Len(vfilename) + 2, 13) < vfiledate Then

                            ' und loeschen
                            vfilesystem.DeleteFile(vbackupdir & vfolderfile.name)

                        End If

                    End If
                Next

            End If


        Catch ex As Exception

        End Try

        ' The duration covers everything since vstartzeit: connecting, the info queries, the
        ' backup, the table sizes and the cleanup.
        Dim vdauer As TimeSpan

        ' gestartet
        vdauer = DateTime.Now.Subtract(vstartzeit)
        ' Stored as whole seconds; CInt rounds, so 89.6 seconds becomes 90.
        dt_backup.Rows(xrow)("dauer") = CInt(vdauer.TotalSeconds)
        ' Reaching this point marks success; any earlier message is not cleared.
        dt_backup.Rows(xrow)("error") = False
        dt_backup.AcceptChanges()
        cn.Close()

    End Sub

    ''' <summary>
    ''' Writes one event log entry per dt_backup row, flagged as an error entry when the row's error
    ''' is True. Each row has its own Try, so a row that cannot be formatted does not stop the rest.
    ''' </summary>
    Sub create_eventlog()

        Dim rowbackup As DataRow

        ' Eventlog-Eintraege schreiben
        For r As Integer = 0 To dt_backup.Rows.Count - 1
            Try
                rowbackup = dt_backup.Rows(r)

                ' Bei Auswerfen Info oder Warning senden - keinen Fehler
                If rowbackup("error") = True Then
                    ' Fenhler
                    h.write_eventlog("BACKUP '" & rowbackup("name") & "-" & rowbackup("database") & "' nach '" & rowbackup("datei") & "':" & vbNewLine & vbNewLine & rowbackup("message"), True)

                Else
                    ' OK
                    h.write_eventlog("BACKUP '" & rowbackup("name") & "-" & rowbackup("database") & "' nach '" & rowbackup("datei") & "':" & vbNewLine & vbNewLine & rowbackup("message"), False)
                End If
            Catch ex As Exception
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Builds an HTML report of all dt_backup rows, grouped under a header per server name, and
    ''' sends it with a FEHLER subject when any row has an error, otherwise OK. Returns send_mail's
    ''' result, or False when building the mail failed.
    ''' </summary>
    Function create_mail() As Boolean

        Dim v_retval As Boolean = False
        Dim row As DataRow

        Dim vfehler As Boolean

        Dim oShell As Object

        Dim x_sql_backup As New Class_sql_backup

        Try

            ' html-code erstellen
            Dim html As String

            ' The styles define the classes used below: h1 for server headers, OK and error with
            ' their bold _f variants for database lines, tab_u and tab for the table list, and h5
            ' for the footer.
            html = "<html>" _
            & "<head>" _
            & "<title>SQL Backup</title>"
            'Begin Code Hack > http://support.microsoft.com/kb/260235
            html = html + "<style type='text/css'>"
            html = html + "h1 { font-family:Verdana; font-size:10pt; font-weight:bold; color:navy; } "
            html = html + "h2 { font-family:Verdana; font-size:10pt; font-weight:bold; color:red; } "


            html = html + "h3 { font-family:Verdana; font-size:7pt; font-weight:bold; color:navy; } "
            html = html + "h4 { font-family:Verdana; font-size:7pt; font-weight:bold; color:red; } "
            html = html + "h5 { font-family:Verdana; font-size:7pt; font-weight:normal; color:navy; } "

            html = html + "span.OK { font-family:Verdana; font-size:7pt; font-weight:normal; color:navy; } "
            html = html + "span.error { font-family:Verdana; font-size:7pt; font-weight:normal; color:red; } "

            html = html + "span.OK_f { font-family:Verdana; font-size:7pt; font-weight:bold; color:navy; } "
            html = html + "span.error_f { font-family:Verdana; font-size:7pt; font-weight:bold; color:red; } "

            html = html + "span.tab_u { font-family:Verdana; font-size:7pt; font-weight:bold; color:CornflowerBlue; } "

            html = html + "span.tab { font-family:Verdana; font-size:7pt; font-weight:normal; color:CornflowerBlue; } "

            'End Code Hack

            html = html + "</style>" _
            & "</head>" _
            & "<body style=""font-family:Verdana; font-size:8pt; font-weight:normal; color:black; &"">"
            'BENUTZERDEFINIERTE FEGLDER FUELLEN
            Dim vstyle_ok As String
            Dim vstyle_ok_f As String

            ' Serverversion, Produktname, Servername
            Dim vserver_version As String = ""
            Dim vproductname As String = ""
            Dim vname_last As String = ""


            ' Rows are reported in table order; ALL rows still present after expansion are
            ' included as well.
            For r As Integer = 0 To dt_backup.Rows.Count - 1

                row = dt_backup.Rows(r)

                Dim vname_akt As String = ""
                Dim vsekunden As String

                ' Servername, Instanzname
                If Not IsDBNull(row("name")) Then
                    vname_akt = LCase(row("name"))
                End If

                ' A header is written whenever the lowercased name differs from the previous
                ' row's, so a server whose rows are not adjacent gets another header.
                If vname_akt <> vname_last Then
                    vname_last = vname_akt

                    Dim vname As String = vname_last
                    ' localhost is replaced by the computer name, so the report shows which
                    ' machine was meant.
                    If LCase(vname) = "localhost" Then
                        'LOCALHOST zu Computer ändern
                        vname = Class_h_environment.computer
                    End If


                    html = html & "<h1>" & vname
                    ' Version and product name come from the first row of each group; vproductname
                    ' keeps its earlier value when this row has none.
                    If Not IsDBNull(row("version")) Then

                        vserver_version = row("version")

                        If Not IsDBNull(row("productname")) Then vproductname = row("productname")

                        html = html & Class_h_db_sql_server.server_version_text(vserver_version, vproductname)

                    End If

                    If Not IsDBNull(row("port")) Then
                        ' The port is only mentioned when it is not the default 1433.
                        If row("Port") <> 1433 Then html = html & " Port: " & row("Port")
                    End If

                    html = html & "</h1>"


                End If

                If row("error") = True Then
                    vstyle_ok = "<span class =""error"">"
                    vstyle_ok_f = "<span class =""error_f"">"
                    ' vfehler is never reset, so a single failed row turns both the subject and
                    ' the send_mail flag to error.
                    vfehler = True
                Else
                    vstyle_ok = "<span class =""OK"">"
                    vstyle_ok_f = "<span class =""OK_f"">"
                End If

                ' Datenbankname und Tabelle
                html = html & vstyle_ok_f
                ' Datenbankname
                html = html & row("database")
                html = html & " ("
                ' size is the sp_helpdb text and is shown as stored.
                If Not IsDBNull(row("size")) Then html = html & row("size")

                ' Log-Size
                If Not IsDBNull(row("log_size")) Then
                    ' A log_size of -1 is not shown; other values print with two decimals, so 12.5
                    ' becomes 12.50 MB.
                    If row("log_size") <> -1 Then html = html & " / Log: " & Format(row("log_size"), "0.00") & " MB"
                End If

                ' recovery model
                If Not IsDBNull(row("RecoveryModel")) Then
                    html = html & " / RecoveryModel: " & row("RecoveryModel")

                End If

                html = html & ")"

                ' Zeilenumbruch
                html = html & "</span><br>"

                ' Ziel-Datei
                html = html & vstyle_ok
                html = html & "Ziel: " & row("datei")

                ' Zeilenumbruch
                html = html & "</span><br>"

                ' Fehler / Laufzeit
                If row("error") = True Then
                    ' Fehler
                    html = html & vstyle_ok
                    html = html & "Fehler: " & row("Message")

                    ' Zeilenumbruch
                    html = html & "</span><br>"

                Else
                    ' Laufzeit
                    If Not IsDBNull(row("dauer")) Then
                        html = html & vstyle_ok
                        Try
                            ' sekunden_text turns the stored whole seconds into display text; if
                            ' it fails, the duration text is left out but the span is still
                            ' closed.
                            vsekunden = h_datum.sekunden_text(row("dauer"))
                            html = html & "Dauer: " & vsekunden
                        Catch ex As Exception
                        End Try

                        ' Zeilenumbruch
                        html = html & "</span><br>"
                    End If
                End If


                ' tabellen-info anzeigen
                Try

                    ' A DataView over dt_database_tables gives filtering and sorting without
                    ' building a second table.
                    Dim dv As New DataView

                    dv.Table = dt_database_tables
                    ' The filter uses this row's server and database, with single quotes doubled,
                    ' to find the sizes backup_01 stored.
                    dv.RowFilter = "Server = '" & Replace(row("server").ToString, "'", "''") & "' AND Datenbank = '" & Replace(row("database").ToString, "'", "''") & "'"
                    dv.Sort = "size DESC"
                    If dv.Count > 0 Then

                        ' Zeilenumbruch
                        html = html & "<br>"

                        ' nur 10 Eintraege
                        Dim e As Integer = 10
                        ' At most ten tables are listed, the largest first because of the size
                        ' DESC sort.
                        If dv.Count < e Then e = dv.Count

                        html = html & "<span class =""tab_u"">"
                        html = html & "Tabellen"
                        html = html & "</span><br>"

                        For x As Integer = 0 To e - 1

                            html = html & "<span class =""tab"">"

                            html = html & dv(x).Item("Tabelle").ToString & " "

                            ' Sizes are in kB; above 2000 they are divided by 1024, so 3072 prints
                            ' as 3.0MB in the culture's number format, while 1500 prints as
                            ' 1500kB.
                            If dv(x).Item("Size") > 2000 Then
                                html = html & " " & Format(dv(x).Item("size") / 1024, "#,##0.0") & "MB"
                                html = html & " (Data " & Format(dv(x).Item("Data_size") / 1024, "#,##0.0") & "MB / Index " & Format(dv(x).Item("Index_size") / 1024, "#,##0.0") & "MB)"
                            Else
                                html = html & " " & dv(x).Item("size") & "kB"
                                html = html & " (Data " & dv(x).Item("Data_size") & "kB / Index " & dv(x).Item("Index_size") & "kB)"
                            End If

                            html = html & "</span><br>"

                        Next

                    End If


                Catch ex As Exception

                End Try

                ' Zeilenumbruch nach jeder Datenbank
                html = html & "<br>"

            Next
            ' Together with the break after the last database, these two breaks separate the list
            ' from the footer.
            html = html & "<br>"
            ' Zeilenumbruch
            html = html & "<br>"
            ' Client anzeigen

            ' Shell ?
            oShell = CreateObject("WScript.Network")

            ' The footer names the program version, the computer reported by WScript.Network and
            ' the current directory from h.
            html = html & "<h5>Version " & vversion & ", gestartet von " & oShell.Computername & " - " & h.h_current_dir & " </h5><br>"

            html = html & "</body></html>"

            ' Subjekt
            Dim vsubjekt As String
            ' vfehler decides the subject and is also passed to send_mail as its last argument.
            If vfehler = True Then
                vsubjekt = "SQL Backup: FEHLER"
            Else
                vsubjekt = "SQL Backup: OK"
            End If

            ' MAil senden
            v_retval = h.send_mail("", "", "", "", vsubjekt, True, html, vfehler)

        Catch ex As Exception

            ' Fehler beim anzeigen
            x_sql_backup.status_fehler_show(Err.Description, True)

            ' log schreiben 20190110
            h.write_eventlog("Fehler beim Erstellen des Mails: " & Err.Description, True)
        End Try

        ' v_retval stays False when any step before send_mail throws.
        Return v_retval

    End Function

End Module
