''' <summary>
''' Edits one row of the backup table. Saving checks the server, database, login and folder inputs
''' in order and creates a row with a new ID when the ID box is empty. It then loads that row into
''' the shared dt_backup_einstellungen table, copies the controls into it and writes it back;
''' deleting removes the row by ID. Both actions refresh the backup grid through Class_einstellungen
''' and close the form. Database_Determine asks list_db for the server's databases and shows them in
''' a separate picker form, while a timer fades the status label out.
''' </summary>
Public Class Einstellungen_backup
    Private Sub Backup_Folder_btn_Click(sender As Object, e As EventArgs) Handles Backup_Folder_btn.Click

        ' The dialog starts at the path already in Backup_Folder, if there is one, and offers no
        ' button for creating new folders.
        Dim fbd As New FolderBrowserDialog
        fbd.RootFolder = System.Environment.SpecialFolder.MyComputer

        ' Len returns 0 for both an empty and a Nothing Text, so SelectedPath is preset only when
        ' a path has been typed.
        If Len(Backup_Folder.Text) > 0 Then
            fbd.SelectedPath = Backup_Folder.Text
        End If

        fbd.ShowNewFolderButton = False


        ' Cancel leaves the text box unchanged.
        If fbd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Backup_Folder.Text = fbd.SelectedPath
        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when code sets Checked and on the button being unchecked, so the
    ''' Focused test limits the view refresh to the button the user actually clicked; any exception
    ''' is ignored.
    ''' </summary>
    Private Sub Anmeldung_windows_rb_CheckedChanged(sender As Object, e As EventArgs) Handles Anmeldung_windows_rb.CheckedChanged

        Try
            Dim cl_e As New Class_einstellungen

            If Anmeldung_windows_rb.Focused = True Then
                cl_e.einstellungen_backup_view()
            End If

        Catch ex As Exception

        End Try


    End Sub

    Private Sub Anmeldung_user_rb_CheckedChanged(sender As Object, e As EventArgs) Handles Anmeldung_user_rb.CheckedChanged

        Try
            Dim cl_e As New Class_einstellungen

            ' Same focus guard as the Windows login button, so a programmatic change of the login
            ' type does not refresh the view.
            If Anmeldung_user_rb.Focused = True Then
                cl_e.einstellungen_backup_view()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Database_rb_CheckedChanged(sender As Object, e As EventArgs) Handles Database_rb.CheckedChanged

        Try
            Dim cl_e As New Class_einstellungen

            ' Same focus guard; switching between one database and all databases refreshes the
            ' view only on a user click.
            If Database_rb.Focused = True Then
                cl_e.einstellungen_backup_view()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Database_all_rb_CheckedChanged(sender As Object, e As EventArgs) Handles Database_all_rb.CheckedChanged

        Try
            Dim cl_e As New Class_einstellungen

            If Database_all_rb.Focused = True Then
                cl_e.einstellungen_backup_view()
            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Validation runs top to bottom and stops at the first failure, showing the message and
    ''' focusing the field; the database is touched only after every check has passed.
    ''' </summary>
    Private Sub save_btn_Click(sender As Object, e As EventArgs) Handles save_btn.Click

        Dim ctrl As Control
        Dim error_txt As String = ""
        Dim feldname As String

        Dim cl_e As New Class_einstellungen

        ' Clears any earlier status text before the new checks run.
        cl_e.backup_status_show("", False)
        Try

            feldname = "Server"
            ' control_get_by_name looks the field up by name on this form; Nothing means no such
            ' control exists and the save is aborted.
            ctrl = control_get_by_name(Me, feldname)
            If IsNothing(ctrl) Then
                error_txt = "Das Feld '" & feldname & "' wurde nicht gefunden."
                cl_e.backup_status_show(error_txt, True)
                Exit Sub
            End If

            If CStr(textbox_nz(ctrl, "")) = "" Then
                error_txt = "Es wurde kein Server eingegeben."
                cl_e.backup_status_show(error_txt, True)
                ctrl.Focus()
                Exit Sub
            End If

            '-----------------------------------
            If Database_rb.Checked = True Then

                ' A database name is required only for the single-database option; for the
                ' all-databases option the column is overwritten with "all" further down.
                feldname = "Database"
                ctrl = control_get_by_name(Me, feldname)
                If IsNothing(ctrl) Then
                    error_txt = "Das Feld '" & feldname & "' wurde nicht gefunden."
                    cl_e.backup_status_show(error_txt, True)
                    Exit Sub
                End If

                If CStr(textbox_nz(ctrl, "")) = "" Then
                    error_txt = "Es wurde keine Datenbank eingegeben."
                    cl_e.backup_status_show(error_txt, True)
                    ctrl.Focus()
                    Exit Sub
                End If

            End If

            '------------------------------------
            ' Benutzername und Kennwort prüfen
            If Anmeldung_user_rb.Checked = True Then
                ' User name and password are demanded only for SQL Server login; Windows login
                ' skips both checks.
                ctrl = control_get_by_name(Me, "SQL_User")
                If CStr(textbox_nz(ctrl, "")) = "" Then
                    error_txt = "Es wurde kein Benutzername (SQL-Server) eingegeben."
                    cl_e.backup_status_show(error_txt, True)
                    ctrl.Focus()
                    Exit Sub
                End If

                ctrl = control_get_by_name(Me, "SQL_pwd")
                If CStr(textbox_nz(ctrl, "")) = "" Then
                    error_txt = "Es wurde kein Kennwort (SQL Server) eingegeben."
                    cl_e.backup_status_show(error_txt, True)
                    ctrl.Focus()
                    Exit Sub
                End If

            End If

            '-----------------------------------
            ctrl = control_get_by_name(Me, "Backup_Folder")
            If CStr(textbox_nz(ctrl, "")) = "" Then
                error_txt = "Es wurde kein Verzeichnis (Backup) eingegeben."
                cl_e.backup_status_show(error_txt, True)
                ctrl.Focus()
                Exit Sub
            End If

            ' Deleting old backups needs the timestamp option, so for example 48 with 'Zeitstempel
            ' anhängen' unchecked is rejected before anything is written.
            If Backup_Filename_delete_after_hours.Value > 0 AndAlso Backup_Filename_date_time.Checked = False Then
                error_txt = "Das Löschen von alten Backups ist nur in Verbindung mit 'Zeitstempel anhängen' möglich."
                cl_e.backup_status_show(error_txt, True)
                Exit Sub
            End If

            Dim backup_id As Int64 = 0
            ' An empty ID box means a new entry, so backup_id stays 0.
            If Len(ID.Text) > 0 Then backup_id = CInt(ID.Text)

            If backup_id = 0 Then

                ' A new entry is first inserted with only its ID, so that the select, dt_save and
                ' dt_to_db below can treat it as an existing row.
                backup_id = get_next_id("backup")
                Dim sql As String = "INSERT INTO backup (ID) VALUES (" & backup_id & ")"
                ' error_description is a shared variable that db_execute sets on failure; it is
                ' reset first so that an older message is not mistaken for a new error.
                error_description = ""
                db_execute(sql, False)
                If error_description <> "" Then
                    cl_e.backup_status_show(error_description, True)
                    Exit Sub
                End If

            End If

            error_description = ""
            ' Loads the single row into the shared table; the later assignments all write to
            ' Rows(0) of this result.
            dt_backup_einstellungen = db_to_dt("select * from backup where id =" & backup_id, False, "")
            If error_description <> "" Then
                error_txt = "Beim Laden des Backup-Eintrags ist ein Fehler aufgetreten (" & error_description & ")."
                cl_e.backup_status_show(error_txt, True)
                Exit Sub
            End If

            ' Semicolon-separated fields that dt_save is told to leave out; several of them are
            ' filled explicitly after the copy.
            Dim feld_ausnahmen As String = "Typ;WindowsAuthentication;Backup_Database;Backup_Logfiles;Port;Backup_Filename_delete_after_hours"

            ' dt_save copies the form's field values into the row and on failure returns False
            ' with the reason in error_txt.
            If Not dt_save(Me, dt_backup_einstellungen, -1, feld_ausnahmen, False, "Speichern", error_txt) Then
                cl_e.backup_status_show(error_txt, True)
                Exit Sub
            End If

            Dim nd As NumericUpDown = f_einstellungen_backup.Backup_Filename_delete_after_hours

            ' In day mode the value is stored as hours, for example 3 days becomes 72; in hour
            ' mode it is stored unchanged.
            If f_einstellungen_backup.delete_day_rb.Checked = True Then
                Try
                    dt_backup_einstellungen.Rows(0)("Backup_Filename_delete_after_hours") = nd.Value * 24
                Catch ex As Exception

                End Try
            Else
                dt_backup_einstellungen.Rows(0)("Backup_Filename_delete_after_hours") = nd.Value

            End If

            ' For the all-databases option the Database column is set to "all" whatever the text
            ' box held.
            If Database_all_rb.Checked = True Then dt_backup_einstellungen.Rows(0)("Database") = "all"

            dt_backup_einstellungen.Rows(0)("WindowsAuthentication") = Anmeldung_windows_rb.Checked
            ' The database flag is always set and the log-file flag always cleared, whatever the
            ' form showed.
            dt_backup_einstellungen.Rows(0)("Backup_Database") = True
            dt_backup_einstellungen.Rows(0)("Backup_Logfiles") = False

            ' With Windows login, user and password are stored as NULL so that no earlier
            ' credentials remain in the row.
            If Anmeldung_windows_rb.Checked = True Then
                dt_backup_einstellungen.Rows(0)("SQL_User") = DBNull.Value
                dt_backup_einstellungen.Rows(0)("SQL_pwd") = DBNull.Value
            End If

            ' TO DB
            If Not dt_to_db(dt_backup_einstellungen, "backup", "ID") Then
                ' dt_to_db reports its failure through error_description, which is shown here.
                cl_e.backup_status_show(error_description, True)
                Exit Sub
            End If

            cl_e.backup_status_show("Eintrag wurde gespeichert.", False)
            cl_e.status_save_ausblenden(1)

            ' The grid is refreshed with the saved ID before this form closes.
            cl_e.backups_datagridview_view(backup_id)

            Me.Close()


        Catch ex As Exception
            ' Err.Description carries the same message as ex inside this Catch.
            error_txt = Err.Description
            cl_e.backup_status_show(error_txt, True)
        End Try

    End Sub

    ''' <summary>
    ''' Each tick adds 5 to every RGB channel of the status colour until all three reach 255, then
    ''' stops the timer and clears the text. Starting from black (0,0,0) this takes 51 ticks, about
    ''' 0.77 seconds at the 15 ms interval that is set on every tick.
    ''' </summary>
    Private Sub Timer_status_ausblenden_Tick(sender As Object, e As EventArgs) Handles Timer_status_ausblenden.Tick
        Try
            ' Timer für Fade-Out
            Timer_status_ausblenden.Interval = 15 ' Dauer bis zum Ausblenden ändern

            ' Int-Variable für die Farben deklarieren und Startwert zuweisen = aktuelle Farbe(n) des Labels auslesen
            Dim ForeColor_r As Integer = Me.status.ForeColor.R
            Dim ForeColor_g As Integer = Me.status.ForeColor.G
            Dim ForeColor_b As Integer = Me.status.ForeColor.B

            ' Farbe jedes Intervalls erhöhen
            ForeColor_b = ForeColor_b + 5 ' Zahlenwert nach belieben ändern
            ForeColor_r = ForeColor_r + 5
            ForeColor_g = ForeColor_g + 5 ' Zahlenwert nach belieben ändern

            ' Abfrage, ob Farbwert schon 255 beträgt. wenn ja (& nicht oder) den Timer stoppen, Text löschen und Farben zurücksetzen
            If ForeColor_b >= 255 And ForeColor_g >= 255 And ForeColor_r >= 255 Then
                Timer_status_ausblenden.Enabled = False
                status.Text = ""
                Application.DoEvents()

            Else

                ' Abfrage, ob Wert >= 255,  wenn ja, dann Wert = 255 (wichtig für die Funktion "Fade.Out")
                If ForeColor_b > 255 Then
                    ' Clamping is required because Color.FromArgb throws for components above 255;
                    ' for example 253 + 5 = 258 is stored as 255.
                    ForeColor_b = 255
                End If

                If ForeColor_r > 255 Then
                    ForeColor_r = 255
                End If

                If ForeColor_g > 255 Then
                    ForeColor_g = 255
                End If

                ' Farbe den Labels wieder zuweisen & dabei die erhöhte Farben noch transparent schalten
                status.ForeColor = Color.FromArgb(0, ForeColor_r, ForeColor_g, ForeColor_b)
                ' DoEvents lets the label repaint between ticks.
                Application.DoEvents()
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation first; vbDefaultButton2 makes No the default, so pressing Enter keeps
    ''' the entry.
    ''' </summary>
    Private Sub delete_btn_Click(sender As Object, e As EventArgs) Handles delete_btn.Click

        ' Benutzer nach Bestätigung fragen
        Dim cl_e As New Class_einstellungen

        If MsgBox("Soll der Backup-Eintrag gelöscht werden?",
              vbQuestion + vbYesNo + vbDefaultButton2, "Eintrag löschen") = vbNo Then Exit Sub

        Try

            Dim backup_id As Int64 = 0
            ' An empty ID box leaves backup_id at 0.
            If Len(ID.Text) > 0 Then backup_id = CInt(ID.Text)

            error_description = ""
            ' Same error_description pattern as in saving: reset, execute, then check for a
            ' message.
            db_execute("delete * from backup where id = " & backup_id, False)
            If error_description <> "" Then
                cl_e.status_show(Me, error_description, True)
                Exit Sub
            End If

            cl_e.backup_status_show("Eintrag wurde gelöscht.", False)
            cl_e.status_save_ausblenden(1)

            ' The grid is refreshed with 0 because the deleted ID no longer exists.
            cl_e.backups_datagridview_view(0)

            Me.Close()


        Catch ex As Exception
            cl_e.status_show(Me, Err.Description, True)
        End Try

    End Sub

    Private Sub Einstellungen_backup_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint

        ' Draws two 1-pixel separator lines across 900 pixels, at y = 35 and y = 380; the pen is
        ' disposed, while the Graphics object belongs to the paint event.
        Dim pen As New Pen(Color.DarkGray, 1)

        Dim g As Graphics = e.Graphics

        ' Linien
        g.DrawLine(pen, 0, 380, 900, 380)
        g.DrawLine(pen, 0, 35, 900, 35)
        pen.Dispose()

    End Sub

    ''' <summary>
    ''' Collects server, optional instance and, for SQL login, user and password, fetches the
    ''' database list and opens the picker form bound to it.
    ''' </summary>
    Private Sub Database_Determine_Click(sender As Object, e As EventArgs) Handles Database_Determine.Click

        Dim ctrl As Control
        Dim error_txt As String
        Dim wert_txt As String
        Dim feldname As String

        Dim cl_e As New Class_einstellungen

        Try


            cl_e.backup_status_show("Datenbanken ermitteln ...", False)

            Dim SQL_Server As String = ""
            Dim SQL_Instance As String = ""
            ' SQL_Database is never filled here, so list_db always receives an empty database name
            ' from this method.
            Dim SQL_Database As String = ""
            Dim SQL_User As String = ""
            Dim SQL_pwd As String = ""

            ' Server eingegeben?
            feldname = "Server"
            ctrl = control_get_by_name(Me, feldname)
            If IsNothing(ctrl) Then
                error_txt = "Das Feld '" & feldname & "' wurde nicht gefunden."
                cl_e.status_show(Me, error_txt, True)
                Exit Sub
            End If

            wert_txt = textbox_nz(ctrl, "")
            If wert_txt = "" Then
                error_txt = "Es wurde kein Server eingegeben."
                cl_e.backup_status_show(error_txt, True)
                ctrl.Focus()
                Exit Sub
            End If

            SQL_Server = wert_txt

            '------------------------------------
            ' Instanz
            feldname = "Instance"
            ctrl = control_get_by_name(Me, feldname)
            If IsNothing(ctrl) Then
                error_txt = "Das Feld '" & feldname & "' wurde nicht gefunden."
                cl_e.status_show(Me, error_txt, True)
                Exit Sub
            End If

            wert_txt = textbox_nz(ctrl, "")
            ' The instance is optional; an empty box leaves SQL_Instance empty.
            If wert_txt <> "" Then SQL_Instance = wert_txt

            ' Benutzername und Kennwort prüfen
            If Anmeldung_user_rb.Checked = True Then
                ctrl = control_get_by_name(Me, "SQL_User")
                wert_txt = textbox_nz(ctrl, "")
                If wert_txt = "" Then
                    error_txt = "Es wurde kein Benutzername (SQL-Server) eingegeben."
                    cl_e.backup_status_show(error_txt, True)
                    ctrl.Focus()
                    Exit Sub
                End If

                SQL_User = wert_txt

                ctrl = control_get_by_name(Me, "SQL_pwd")
                wert_txt = textbox_nz(ctrl, "")
                If wert_txt = "" Then
                    error_txt = "Es wurde kein Kennwort (SQL Server) eingegeben."
                    cl_e.backup_status_show(error_txt, True)
                    ctrl.Focus()
                    Exit Sub
                End If

                SQL_pwd = wert_txt

            End If

            ' The wait cursor and DoEvents make the cursor change visible before the list_db call,
            ' which blocks.
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            Try
                Dim dt_db As DataTable

                error_description = ""
                ' list_db returns the databases as a DataTable and signals failure through
                ' error_description.
                dt_db = list_db(SQL_Server, SQL_Instance, SQL_Database, SQL_User, SQL_pwd)
                If error_description <> "" Then
                    Me.Cursor = Cursors.Default
                    cl_e.backup_status_show(error_description, True)
                    Exit Sub
                End If

                Try

                    Try
                        ' Any picker still open is closed first; an error, for example when the
                        ' old form is already gone, is ignored.
                        f_einstellungen_backup_db.Close()
                    Catch ex As Exception

                    End Try

                    f_einstellungen_backup_db = New Einstellungen_backup_db

                    ' The tooltip is disposed together with the picker form through the Disposed
                    ' handler, so it does not outlive the form.
                    Dim tt As New ToolTip()
                    ' The tooltip goes with the picker it belongs to.
                    AddHandler f_einstellungen_backup_db.Disposed, Sub() tt.Dispose()
                    With f_einstellungen_backup_db
                        tt.SetToolTip(.Database_cbo, "Datenbank wählen")
                        tt.SetToolTip(.Button1, "Übernehmen")
                    End With

                    With f_einstellungen_backup_db.Database_cbo
                        ' The combo box binds to the Database_name column of the list_db result,
                        ' both for display and as value.
                        .DataSource = dt_db
                        .ValueMember = "Database_name"
                        .DisplayMember = "Database_name"
                    End With

                    ' The picker opens 200 pixels right of and below this form's top-left corner.
                    f_einstellungen_backup_db.Top = Me.Top + 200
                    f_einstellungen_backup_db.Left = Me.Left + 200

                    Me.Cursor = Cursors.Default
                    cl_e.backup_status_show("", False)

                    ' Show opens the picker without blocking, so this method returns at once.
                    f_einstellungen_backup_db.Show()

                Catch ex As Exception

                End Try

            Catch ex As Exception
                Me.Cursor = Cursors.Default
                error_txt = Err.Description
                cl_e.backup_status_show(error_txt, True)
            End Try

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            error_txt = Err.Description
            cl_e.backup_status_show(error_txt, True)
        End Try

    End Sub

    ''' <summary>
    ''' Only the button that becomes checked does the work; the handler of the one being unchecked
    ''' exits at once.
    ''' </summary>
    Private Sub delete_day_rb_CheckedChanged(sender As Object, e As EventArgs) Handles delete_day_rb.CheckedChanged

        If delete_day_rb.Checked = False Then Exit Sub

        Dim cl_e As New Class_einstellungen
        cl_e.einstellungen_backup_view()

        If delete_day_rb.Checked = True AndAlso Backup_Filename_delete_after_hours.Value <> 0 Then

            Try

                ' Converts hours to days, for example 72 to 3; values below 24 are left as they
                ' are.
                If Backup_Filename_delete_after_hours.Value >= 24 Then
                    Backup_Filename_delete_after_hours.Value = Backup_Filename_delete_after_hours.Value / 24
                End If

            Catch ex As Exception

            End Try

        End If

    End Sub

    Private Sub delete_hour_rb_CheckedChanged(sender As Object, e As EventArgs) Handles delete_hour_rb.CheckedChanged

        If delete_hour_rb.Checked = False Then Exit Sub

        Dim cl_e As New Class_einstellungen
        cl_e.einstellungen_backup_view()


        If delete_hour_rb.Checked = True AndAlso Backup_Filename_delete_after_hours.Value <> 0 Then

            Try

                ' Converts days to hours, for example 3 to 72; values of 24 or more are taken as
                ' hours already and left as they are.
                If Backup_Filename_delete_after_hours.Value < 24 Then
                    Backup_Filename_delete_after_hours.Value = Backup_Filename_delete_after_hours.Value * 24
                End If

            Catch ex As Exception

            End Try

        End If
    End Sub
End Class
