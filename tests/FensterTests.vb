Imports System.Reflection

''' <summary>
''' Main window, settings window and backup job editor with its database picker.
''' </summary>
Public Class FensterTests
    ''' <summary>
    ''' The test runs inside Ui so that every form is created and clicked on the one STA thread from
    ''' Hilfe. An empty extra SQL leaves the settings file at the shipped schema with no backup
    ''' rows.
    ''' </summary>
    <Fact>
    Sub Hauptfenster_Einstellungen_haelt_den_Countdown_an_und_Abbrechen_schliesst()
        Dim v_datei As String = einstellungen_neu("")
        Ui(Sub()
               verbinden(v_datei)
               Dim x_sql_backup As New Class_sql_backup
               ' start() runs before f.Show(). The assert after it expects Timer_Abbruch to be
               ' running once the main form is visible.
               x_sql_backup.start()
               f.Show()
               Assert.True(f.Timer_Abbruch.Enabled)
               ' One click on the settings button is expected to do two things: disable
               ' Timer_Abbruch and make f_einstellungen visible.
               f.einstellungen_btn.PerformClick()
               Assert.False(f.Timer_Abbruch.Enabled)
               Assert.True(f_einstellungen.Visible)
               f_einstellungen.Close()

               ' A separate Form1 instance checks that Button1 closes and disposes its own form,
               ' apart from the main form f.
               Dim fx As New Form1
               fx.Show()
               fx.Button1.PerformClick()
               Assert.True(fx.IsDisposed)
           End Sub)
    End Sub

    <Fact>
    Sub Einstellungen_werden_gespeichert_und_die_Testmail_kommt_an()
        ' A recipient that is unique per run lets mail_lesen pick this test's mail out of the
        ' shared mail folder, where the other tests' mails also land.
        Dim v_an As String = "test-" & Guid.NewGuid.ToString("N") & "@localhost"
        Dim v_datei As String = einstellungen_neu("")
        Ui(Sub()
               verbinden(v_datei)
               Dim cl_e As New Class_einstellungen
               cl_e.einstellungen_öffnen()
               With f_einstellungen
                   ' The SMTP fields start disabled and become enabled only once send_mail is
                   ' ticked, so the test checks this before filling them.
                   Assert.False(.SMTP_Server.Enabled)
                   .send_mail.Checked = True
                   Assert.True(.SMTP_Server.Enabled)
                   .SMTP_Server.Text = "localhost"
                   ' localhost:8025 is the same SMTP server that mail_einstellungen writes for the
                   ' process tests.
                   .SMTP_Server_Port.Value = 8025
                   .SMTP_from.Text = "sqlbackup@localhost"
                   .SMTP_to.Text = v_an
                   ' 600 is read back later as 600L, so the stored column comes back as a 64-bit
                   ' integer, not as the decimal the control holds.
                   .Connection_Timeout.Value = 600
                   .save_btn.PerformClick()
                   Assert.Equal("Einstellungen wurden gespeichert.", .status.Text)
                   ' The test mail uses the values just saved. The status text only confirms the
                   ' send; the mail content is checked after Ui has returned.
                   .Mail_test_btn.PerformClick()
                   Assert.Equal("Die Testmail wurde gesendet.", .status.Text)
                   .Close()
               End With

               ' as after a restart
               verbinden(v_datei)
               ' Reading dt_einstellungen again from the file proves the values reached the disk
               ' and were not just kept in the form.
               Assert.Equal(True, dt_einstellungen.Rows(0)("send_mail"))
               Assert.Equal(v_an, dt_einstellungen.Rows(0)("SMTP_to"))
               Assert.Equal(600L, dt_einstellungen.Rows(0)("Connection_Timeout"))
               ' SMTP_cc was never filled and must stay DBNull, not turn into an empty string.
               Assert.Equal(DBNull.Value, dt_einstellungen.Rows(0)("SMTP_cc"))
           End Sub)
        ' mail_lesen polls for up to 20 seconds on the test thread, after the form thread's work
        ' is done.
        Assert.Contains("Subject: SQL Backup: Testmail", mail_lesen(v_an))
    End Sub

    <Fact>
    Sub Backup_Eintrag_pruefen_speichern_bearbeiten_Datenbank_waehlen_und_loeschen()
        ' mariadb_testdaten provides sqlb_shop and sqlb_lager, which the database picker lists
        ' further down.
        mariadb_testdaten()
        Dim v_datei As String = einstellungen_neu("")
        Ui(Sub()
               verbinden(v_datei)
               Dim cl_e As New Class_einstellungen
               cl_e.einstellungen_öffnen()
               f_einstellungen.backup_new_btn.PerformClick()
               With f_einstellungen_backup
                   Assert.Equal("Neuer Eintrag", .Text)
                   ' A save with an empty Server must be refused with a status message, and the
                   ' editor stays open.
                   .Server.Text = ""
                   .save_btn.PerformClick()
                   Assert.Equal("Es wurde kein Server eingegeben.", .status.Text)
                   .Server.Text = "localhost"
                   .Database_rb.Checked = True
                   .Database.Text = "sqlb_shop"
                   .Backup_Folder.Text = "/tmp"
                   ' A delete age without 'Zeitstempel anhängen' is rejected. The editor only
                   ' closes on save after Backup_Filename_date_time is checked.
                   .Backup_Filename_delete_after_hours.Value = 2
                   .save_btn.PerformClick()
                   Assert.Equal("Das Löschen von alten Backups ist nur in Verbindung mit 'Zeitstempel anhängen' möglich.", .status.Text)
                   .Backup_Filename_date_time.Checked = True
                   .save_btn.PerformClick()
                   Assert.True(.IsDisposed)
               End With

               Dim dt As DataTable = h_db.db_to_dt("select * from backup", True, "")
               Assert.Equal(1, dt.Rows.Count)
               ' The 2 entered with the day option is stored in hours: 2 × 24 = 48. active and
               ' WindowsAuthentication come out True without the test touching them.
               Assert.Equal("localhost|sqlb_shop|/tmp|48|True|True|True", String.Join("|", {"server", "Database", "Backup_Folder", "Backup_Filename_delete_after_hours", "Backup_Filename_date_time", "active", "WindowsAuthentication"}.Select(Function(x) dt.Rows(0)(x).ToString)))
               ' An instance left empty is stored as DBNull.
               Assert.Equal(DBNull.Value, dt.Rows(0)("instance"))
               Assert.Equal(1, f_einstellungen.backups_datagridview.Rows.Count)

               ' double-click on the row
               GetType(einstellungen).GetMethod("backups_datagridview_CellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f_einstellungen, {Nothing, New DataGridViewCellEventArgs(0, 0)})
               ' The private handler is called through reflection with cell (0, 0) in place of a
               ' real double click. It reopens the editor in edit mode for the saved row.
               With f_einstellungen_backup
                   Assert.Equal("Eintrag bearbeiten", .Text)
                   Assert.Equal("sqlb_shop", .Database.Text)
                   Assert.True(.Database_rb.Checked)
                   ' The stored 48 hours come back as 2 with delete_day_rb selected, which
                   ' reverses the conversion made on save.
                   Assert.Equal(2D, .Backup_Filename_delete_after_hours.Value)
                   Assert.True(.delete_day_rb.Checked)
                   ' Database_Determine opens f_einstellungen_backup_db. Its combo items are
                   ' DataRowViews with a DATABASE_NAME column.
                   .Database_Determine.PerformClick()
               End With
               With f_einstellungen_backup_db
                   Dim v_namen As List(Of String) = .Database_cbo.Items.Cast(Of DataRowView).Select(Function(x) x("DATABASE_NAME").ToString).ToList
                   Assert.Contains("sqlb_shop", v_namen)
                   ' Selecting sqlb_lager by its position in the listed names and pressing Button1
                   ' writes that name back into the editor's Database field.
                   .Database_cbo.SelectedIndex = v_namen.IndexOf("sqlb_lager")
                   .Button1.PerformClick()
               End With
               Assert.Equal("sqlb_lager", f_einstellungen_backup.Database.Text)

               ' what the delete button sends after its question
               Assert.True(h_db.db_execute("delete * from backup where id = " & dt.Rows(0)("ID"), True))
               Assert.Equal(0, h_db.db_to_dt("select * from backup", True, "").Rows.Count)
           End Sub)
    End Sub
End Class
